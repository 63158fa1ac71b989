' Fills screen lists (combo boxes and checked list boxes) from database lookup tables: branches,
' gratifications, salary change types, beneficiary types, payroll codes and person types. One
' function instead adds up a person's gratification values. Each routine builds its SQL text, runs
' it on CR77LibLogin.HSIS.BDConexao, walks the recordset adding one formatted entry per row, and
' closes the recordset. Several routines restrict rows by the class fields mvarUsrNivel,
' mvarTipoRestricao, mvarUsrNome and mvarCodEmpresa, so those fields must be set before any loader
' is called. Errors are either passed over with Resume Next or sent to CR_TrataErros.
Option Strict Off
Option Explicit On

Imports System
Imports VBLibrary
Imports RotAnu.VBahHelpers
Imports RotAnu.CR_Rotinas
Imports ADODB

Partial Friend Class o77CRLib

	'Variáveis do Usuário

	Public Sub CR_sCarregaFiliais(ByRef pCbFil As Object, pModo As Short)

		Dim sSql As String
		Dim bFilTodas As Boolean

		On Error Resume Next

        sSql = ""
        ' Level 0 users, and users above level 0 whose restriction type is below 2, see every
        ' enabled branch of the company. Anyone else sees only the branches linked to one of their
        ' profiles. Quotes are doubled so the company code stays a valid SQL literal.
        If mvarUsrNivel = 0 Or (mvarUsrNivel > 0 And mvarTipoRestricao < 2) Then
            sSql = "SELECT filNroFilial, filNomeFilial FROM FILIAL"
            sSql = sSql & " WHERE filCodEmpresa = '" & Replace(mvarCodEmpresa, "'", "''") & "'"
            sSql = sSql & " AND (filHabilitado = 0 OR filHabilitado Is Null) "
            ' Only the unrestricted list may offer the "TODAS" entry, so a restricted user can
            ' never choose all branches.
            bFilTodas = True
        Else
            sSql = "SELECT DISTINCT filNroFilial, filNomeFilial "
            sSql = sSql & " FROM SIS_PERFIL_FILIAL, FILIAL"
            sSql = sSql & " WHERE CodEmpresa = filCodEmpresa"
            sSql = sSql & " AND NroFilial = filNroFilial"
            sSql = sSql & " AND CodEmpresa = '" & Replace(mvarCodEmpresa, "'", "''") & "'"
            sSql = sSql & " AND (filHabilitado = 0 OR filHabilitado Is Null) "
            sSql = sSql & " AND CodPerfil IN"
            sSql = sSql & " (SELECT CodPerfil FROM SIS_USUARIO_PERFIL"
            ' The user name is upper-cased before matching CodUsuario, so profile lookup does not
            ' depend on how the name was typed.
            sSql = sSql & " WHERE CodUsuario = '" & Replace(UCase(mvarUsrNome), "'", "''") & "')"
            bFilTodas = False
        End If
        sSql = sSql & " ORDER BY filNroFilial ASC"

		Dim RsADO As Recordset
		' pCbFil is late-bound (Object), so AddItem, ItemData and NewIndex are resolved at run
		' time. Entries are appended to whatever the combo already holds, because it is not
		' cleared here.
		RsADO = CR77LibLogin.HSIS.BDConexao.Execute(sSql, , 0)

        If RsADO.EOF Then
            ' An empty result shows message 149 for "Filiais" and leaves the combo unchanged.
            CR77Lib.oErr.CR_Msg(149, 16, "Filiais")
        Else
            ' pModo 1 or 3 adds "TODAS" with ItemData 0. pModo 2 or 3 shows number and name, and
            ' any other value shows the number alone. For example, pModo 3 gives "TODAS" followed
            ' by lines such as the padded number, " - " and the name.
            If (pModo = 1 Or pModo = 3) And bFilTodas Then
                pCbFil.AddItem("TODAS")
                pCbFil.ItemData(pCbFil.NewIndex) = 0
            End If
            Do While Not RsADO.EOF
                If pModo = 2 Or pModo = 3 Then
                    ' The branch number goes through CR_fAjustaDireita with width 4 and fill "0",
                    ' so every number shows in the same fixed width.
                    pCbFil.AddItem(CR77Lib.oLib.CR_fAjustaDireita(RsADO.Fields("FilNroFilial").Value, 4, "0") & " - " & RsADO.Fields("filNomeFilial").Value)
                Else
                    pCbFil.AddItem(CR77Lib.oLib.CR_fAjustaDireita(RsADO.Fields("FilNroFilial").Value, 4, "0"))
                End If
                ' ItemData keeps the numeric branch number, so callers read the code from ItemData
                ' rather than parsing the display text.
                pCbFil.ItemData(pCbFil.NewIndex) = RsADO.Fields("FilNroFilial").Value
                RsADO.MoveNext()
            Loop
            ' Selects the first entry, which is "TODAS" whenever it was added.
            pCbFil.ListIndex = 0
        End If

		' The Nothing check avoids a second error when Execute produced no recordset.
		If Not RsADO Is Nothing Then RsADO.Close()
		RsADO = Nothing

	End Sub

    ''' <summary>
    ''' Same as CR_sCarregaFiliais, but typed to VB6ComboBox with a position argument of -1 on
    ''' AddItem. The restriction rule also differs: only level 0 sees all branches, and every other
    ''' level is filtered through CST_SIS_PERFIL_FILIAL, whatever mvarTipoRestricao holds.
    ''' </summary>
    Public Sub CR_sCarregaFiliaisVincEsp(ByRef pCbFil As VB6ComboBox, pModo As Short)

        Dim sSql As String
        Dim bFilTodas As Boolean

        On Error Resume Next

        sSql = ""
        If mvarUsrNivel = 0 Then
            sSql = "SELECT filNroFilial, filNomeFilial FROM FILIAL"
            sSql = sSql & " WHERE filCodEmpresa = '" & Replace(mvarCodEmpresa, "'", "''") & "'"
            sSql = sSql & " AND (filHabilitado = 0 OR filHabilitado Is Null) "
            bFilTodas = True
        Else
            sSql = "SELECT DISTINCT filNroFilial, filNomeFilial "
            sSql = sSql & " FROM CST_SIS_PERFIL_FILIAL, FILIAL"
            sSql = sSql & " WHERE CodEmpresa = filCodEmpresa"
            sSql = sSql & " AND NroFilial = filNroFilial"
            sSql = sSql & " AND CodEmpresa = '" & Replace(mvarCodEmpresa, "'", "''") & "'"
            sSql = sSql & " AND (filHabilitado = 0 OR filHabilitado Is Null) "
            sSql = sSql & " AND CodPerfil IN"
            sSql = sSql & " (SELECT CodPerfil FROM SIS_USUARIO_PERFIL"
            sSql = sSql & " WHERE CodUsuario = '" & Replace(UCase(mvarUsrNome), "'", "''") & "')"
            bFilTodas = False
        End If
        sSql = sSql & " ORDER BY filNroFilial ASC"

        Dim RsADO As Recordset
        RsADO = CR77LibLogin.HSIS.BDConexao.Execute(sSql, , 0)

        If RsADO.EOF Then
            CR77Lib.oErr.CR_Msg(149, 16, "Filiais")
        Else
            If (pModo = 1 Or pModo = 3) And bFilTodas Then
                pCbFil.AddItem("TODAS", -1)
                pCbFil.ItemData(pCbFil.NewIndex) = 0
            End If
            Do While Not RsADO.EOF
                If pModo = 2 Or pModo = 3 Then
                    pCbFil.AddItem(CR77Lib.oLib.CR_fAjustaDireita(RsADO.Fields("FilNroFilial").Value, 4, "0") & " - " & RsADO.Fields("filNomeFilial").Value, -1)
                Else
                    pCbFil.AddItem(CR77Lib.oLib.CR_fAjustaDireita(RsADO.Fields("FilNroFilial").Value, 4, "0"), -1)
                End If
                pCbFil.ItemData(pCbFil.NewIndex) = RsADO.Fields("FilNroFilial").Value
                RsADO.MoveNext()
            Loop
            pCbFil.ListIndex = 0
        End If

        If Not RsADO Is Nothing Then RsADO.Close()
        RsADO = Nothing

    End Sub

	''' <summary>
	''' Clears pGratif and lists each gratification of person pCodPessoa in company pEmpCargo.
	''' GRATIF_PESSOA is joined to GRATIF_VALOR on table code, effective date and gratification
	''' code. Each line reads code, " - ", denomination padded to 30 characters, two spaces, then a
	''' 12-character value column.
	''' </summary>
	Public Sub CR_sCarregaGratif(ByRef pGratif As VB6ComboBox, pCodPessoa As Integer, pEmpCargo As String, pPrivSal As Boolean)

		Dim sSql As String
		' The code and denomination are held in FixedString buffers of 8 and 30 characters, which
		' give every line the same width up to the value column.
		Dim sCodGratificacao As New FixedString(8)
		Dim sDenominGratif As New FixedString(30)
		Dim sValorGratific As String

		On Error GoTo TrataErro

		pGratif.Clear()

		sSql = "SELECT * FROM GRATIF_PESSOA, GRATIF_VALOR "
		sSql = sSql & " WHERE gpsCodPessoa=" & CStr(pCodPessoa)
		sSql = sSql & " AND gvlCodEmpresa='" & Replace(pEmpCargo, "'", "''") & "'"
		sSql = sSql & " AND gpsCodTabela=gvlCodTabela"
		sSql = sSql & " AND gpsDataVigencia=gvlDataVigencia"
		sSql = sSql & " AND gpsCodGratificacao=gvlCodGratificacao"
		sSql = sSql & " ORDER BY gpsCodTabela, gpsCodGratificacao"

		Dim RsADO As Recordset
		RsADO = CR77LibLogin.HSIS.BDConexao.Execute(sSql, , 0)

		If Not RsADO.EOF Then

			Do While Not RsADO.EOF

				sCodGratificacao.Value = Trim(RsADO.Fields("gvlCodGratificacao").Value)

				sDenominGratif.Value = Trim(RsADO.Fields("gvlDenominacao").Value)
				' Pads the denomination with spaces up to 30 characters, so the value column
				' starts at the same position on every line.
				sDenominGratif.Value = sDenominGratif.Value & Space(30 - Len6(sDenominGratif.Value))

				' Without salary privilege, the amount is hidden behind 12 asterisks, which keeps
				' the column width.
				If Not pPrivSal Then
					sValorGratific = String6(12, "*")
				Else
					' The amount is formatted "#,##0.00" and right-aligned to 12 characters. For
					' example, 1234.5 becomes "1,234.50" (8 characters) with 4 leading spaces.
					' Text longer than 12 characters is kept whole.
					sValorGratific = Format6(RsADO.Fields("gvlValorGratificacao").Value, "#,##0.00", 0, 0)
					If Len6(sValorGratific) > 12 Then
						sValorGratific = sValorGratific
					Else
						sValorGratific = Space(12 - Len6(sValorGratific)) & sValorGratific
					End If
				End If

				pGratif.AddItem(sCodGratificacao.Value & " - " & sDenominGratif.Value & "  " & sValorGratific, -1)

				RsADO.MoveNext()
			Loop

			' The first gratification is selected only when at least one row was loaded, so an
			' empty result leaves nothing selected.
			pGratif.ListIndex = 0

		End If

Sair:

		If Not RsADO Is Nothing Then RsADO.Close()
		RsADO = Nothing

		Exit Sub

TrataErro:

		' After the error is reported, control always goes to Sair, so the recordset is closed on
		' both paths.
		CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Carrega Gratificações")

		Resume Sair

	End Sub

	''' <summary>
	''' Returns the total of the gratification values of pCodPessoa in company pEmpCargo. It uses
	''' the same join as CR_sCarregaGratif. The result is 0 when there are no rows or when an error
	''' occurs, because the result is set to 0 before the query runs.
	''' </summary>
	Public Function CR_f77BuscaGratificacao(ByVal pCodPessoa As Integer, ByVal pEmpCargo As String) As Double

		Dim sSql As String
		Dim dblTotalGratif As Double

		On Error GoTo TrataErro

		CR_f77BuscaGratificacao = 0

		dblTotalGratif = 0

		sSql = "SELECT * FROM GRATIF_PESSOA, GRATIF_VALOR "
		sSql = sSql & " WHERE gpsCodPessoa=" & CStr(pCodPessoa)
		sSql = sSql & " AND gvlCodEmpresa='" & Replace(pEmpCargo, "'", "''") & "'"
		sSql = sSql & " AND gpsCodTabela=gvlCodTabela"
		sSql = sSql & " AND gpsDataVigencia=gvlDataVigencia"
		sSql = sSql & " AND gpsCodGratificacao=gvlCodGratificacao"
		sSql = sSql & " ORDER BY gpsCodTabela, gpsCodGratificacao"

		Dim RsADO As Recordset
		RsADO = CR77LibLogin.HSIS.BDConexao.Execute(sSql, , 0)

		If Not RsADO.EOF Then

			Do While Not RsADO.EOF
                ' Each value passes through CR_fFormataValor, is formatted "#,##0.00" and
                ' converted back with CDbl. Every amount is therefore rounded to two decimals
                ' before it is added.
                dblTotalGratif = dblTotalGratif + CDbl(VBLibrary.VB6Methods.Format6(CR77Lib.oLib.CR_fFormataValor(RsADO.Fields("gvlValorGratificacao").Value), ("#,##0.00"), 0, 0))

                RsADO.MoveNext()
			Loop

		End If

		' Assigned only after the loop finishes. An error inside the loop jumps past this line, so
		' the function keeps the 0 set at the start.
		CR_f77BuscaGratificacao = dblTotalGratif

Sair:

        If Not RsADO Is Nothing Then RsADO.Close()
        RsADO = Nothing

        Exit Function

TrataErro:

        CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Busca Gratificações")

        Resume Sair

    End Function

	''' <summary>
	''' Clears the checked list and loads every salary change type from HSTSALAR as "code -
	''' denomination", ordered by code.
	''' </summary>
	Public Sub CR_sCarregaTpAltSal(ByRef pLstTpFol As VB6CheckedListBox)

        Dim sSQL As String
        Dim iErro As Short

		On Error GoTo TrataErro

		pLstTpFol.Clear()

        sSQL = "SELECT * FROM HSTSALAR ORDER BY cadcodDetAssunto"

        Dim RsADO As Recordset
        RsADO = CR77LibLogin.HSIS.BDConexao.Execute(sSQL, , 0)

        If Not RsADO.EOF Then

            Do While Not RsADO.EOF

                pLstTpFol.AddItem(RsADO.Fields("cadCodDetAssunto").Value & " - " & RsADO.Fields("cadDenominacao").Value, -1)

                RsADO.MoveNext()
            Loop
        End If

Sair:

        If Not RsADO Is Nothing Then RsADO.Close()
        RsADO = Nothing

        ' Clears the SQL text on the way out.
        sSQL = ""

        Exit Sub

TrataErro:

        ' The value returned by CR_TrataErros decides the next step. 4 retries the failing
        ' statement, 5 skips it, and any other value leaves through Sair.
        iErro = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Carga Tipos de Alt. Salarial")
        Select Case iErro
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        Resume Sair

	End Sub

	''' <summary>
	''' Runs under Resume Next. The loop itself handles an empty table, and a first entry is
	''' selected only when something was added. The separator here is "-" without spaces.
	''' </summary>
	Public Sub CR_sCarregaTpBeneficiarios(ByRef pCbBenef As VB6ComboBox)
        ' Carrega as Denominações que encontra-se na Tabelas TipBenef

        Dim sSQL As String

        On Error Resume Next

        pCbBenef.Clear()

        sSQL = "SELECT * FROM TIPBENEF ORDER BY cadCodDetAssunto"

        Dim RsADO As Recordset
        RsADO = CR77LibLogin.HSIS.BDConexao.Execute(sSQL, , 0)

        Do While Not RsADO.EOF

            pCbBenef.AddItem(RsADO.Fields("cadCodDetAssunto").Value & "-" & RsADO.Fields("cadDenominacao").Value, -1)

            RsADO.MoveNext()
		Loop

        If pCbBenef.ListCount > 0 Then
            pCbBenef.ListIndex = 0
        End If

		If Not RsADO Is Nothing Then RsADO.Close()
		RsADO = Nothing

	End Sub

	''' <summary>
	''' Loads every payroll code from TIPOFOLHA. Errors are handled the same way as in
	''' CR_sCarregaTpAltSal.
	''' </summary>
	Public Sub CR_sCarregaTpFol(ByRef pLstTpFol As VB6CheckedListBox)

        Dim sSQL As String
        Dim iErro As Short

		On Error GoTo TrataErro

		pLstTpFol.Clear()

        sSQL = "SELECT * FROM TIPOFOLHA ORDER BY tflCodFolha"

        Dim RsADO As Recordset
        RsADO = CR77LibLogin.HSIS.BDConexao.Execute(sSQL, , 0)

        If Not RsADO.EOF Then

            Do While Not RsADO.EOF

                ' The format "00\.00" puts a literal dot before the last two digits. For example,
                ' 1234 becomes "12.34" and 5 becomes "00.05".
                pLstTpFol.AddItem(VB6Methods.Format6(RsADO.Fields("tflCodFolha").Value, "00\.00", 0, 0) & " - " & RsADO.Fields("tflDenominRotina").Value, -1)

                RsADO.MoveNext()
            Loop
        End If

Sair:

        If Not RsADO Is Nothing Then RsADO.Close()
        RsADO = Nothing

        sSQL = ""

        Exit Sub

TrataErro:

        iErro = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Carga Cód. Folhas")
        Select Case iErro
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        Resume Sair

	End Sub

	''' <summary>
	''' Same as CR_sCarregaTpFol. When pVincEspFolhaUsr is True, a payroll code is listed only if
	''' CR_f76VerifPerfilFolha returns True for it. When it is False, every code is listed.
	''' </summary>
	Public Sub CR_sCarregaTpFolPerfil(ByRef pLstTpFol As VB6CheckedListBox, pVincEspFolhaUsr As Boolean)

        Dim sSQL As String
        Dim iErro As Short

		On Error GoTo TrataErro

		pLstTpFol.Clear()

        sSQL = "SELECT * FROM TIPOFOLHA ORDER BY tflCodFolha"

        Dim RsADO As Recordset
        RsADO = CR77LibLogin.HSIS.BDConexao.Execute(sSQL, , 0)

        If Not RsADO.EOF Then

            Do While Not RsADO.EOF

                If pVincEspFolhaUsr Then
                    If CR77Lib.oModObj.CR_f76VerifPerfilFolha(RsADO.Fields("tflCodFolha").Value) = True Then
                        pLstTpFol.AddItem(VB6Methods.Format6(RsADO.Fields("tflCodFolha").Value, "00\.00", 0, 0) & " - " & RsADO.Fields("tflDenominRotina").Value, -1)
                    End If
                Else
                    pLstTpFol.AddItem(VB6Methods.Format6(RsADO.Fields("tflCodFolha").Value, "00\.00", 0, 0) & " - " & RsADO.Fields("tflDenominRotina").Value, -1)
                End If
                RsADO.MoveNext()
            Loop
        End If

Sair:

        If Not RsADO Is Nothing Then RsADO.Close()
        RsADO = Nothing

        sSQL = ""

        Exit Sub

TrataErro:

        iErro = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Carga Cód. Folhas")
        Select Case iErro
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        Resume Sair

	End Sub

	Public Sub CR_sCarregaTpPess(ByRef pCbTpPess As VB6ComboBox, pModo As Short)

		On Error Resume Next  'Comentar durante o desenvolvimento

		Dim sSql As String
		Dim iPosTp As Short
		Dim iPos As Short

		Dim sVlrParamBepe As String
		Dim sParamCST0007 As String
		Dim iAppCst0007 As Short

		'Restruturação do select para buscar as tabelas de Tipo Pessoa de acordo com a relação entre o
		'usuário x perfil x tipo pessoa

		'Implementação de Selecao dos Tipos de Pessoas que devem aparecer
        'para os cliente que utilizam o cst0007 conforme a tabela de parâmetros Beneficiários

        iAppCst0007 = CShort(CR77Lib.oFAD.CR_fGetParamGEF(0, "", 0, 6, sVlrParamBepe))
        If Trim(sVlrParamBepe) = "CST0007" Then
			'Pesquisa o parametro de beneficiarios
            iAppCst0007 = CShort(CR77Lib.oFAD.CR_fGetParamGEF(1, mvarCodEmpresa, 0, 609, sParamCST0007))
        End If

        Dim RsADO As Recordset

        ' The unrestricted and profile-restricted rules match CR_sCarregaFiliais. Restricted
        ' queries select only code and denomination, through SIS_PERFIL_TIPOPESSOA and the user's
        ' profiles.
        If mvarUsrNivel = 0 Or (mvarUsrNivel > 0 And mvarTipoRestricao < 2) Then
            Select Case pModo
                Case 0, 1    'Folha de pessoal
                    sSql = "SELECT * FROM TIPO_PESSOA WHERE tppTipoFisJur = 1"
                Case 2, 3    'SEE
                    sSql = "SELECT * FROM TIPO_PESSOA"
                Case 4, 5    'Tributario
                    sSql = "SELECT * FROM TIPO_PESSOA WHERE tppTipoFisJur = 1 and tppPesFisCadastro = 1"
            End Select
        Else
            Select Case pModo
                Case 0, 1    'Folha de pessoal
                    sSql = "SELECT DISTINCT tppCodTipoPessoa, tppDenominacao FROM TIPO_PESSOA, SIS_PERFIL_TIPOPESSOA"
                    sSql = sSql & " WHERE tppCodTipoPessoa = CodTipoPessoa AND tppTipoFisJur = 1"
                    sSql = sSql & " AND CodPerfil IN"
                    sSql = sSql & " (SELECT CodPerfil FROM SIS_USUARIO_PERFIL"
                    sSql = sSql & " WHERE CodUsuario = '" & Replace(UCase(mvarUsrNome), "'", "''") & "')"
                Case 2, 3    'SEE
                    sSql = "SELECT DISTINCT tppCodTipoPessoa, tppDenominacao FROM TIPO_PESSOA, SIS_PERFIL_TIPOPESSOA"
                    sSql = sSql & " WHERE tppCodTipoPessoa = CodTipoPessoa"
                    sSql = sSql & " AND CodPerfil IN"
                    sSql = sSql & " (SELECT CodPerfil FROM SIS_USUARIO_PERFIL"
                    sSql = sSql & " WHERE CodUsuario = '" & Replace(UCase(mvarUsrNome), "'", "''") & "')"
                Case 4, 5    'Tributario
                    sSql = "SELECT DISTINCT tppCodTipoPessoa, tppDenominacao FROM TIPO_PESSOA, SIS_PERFIL_TIPOPESSOA"
                    sSql = sSql & " WHERE tppCodTipoPessoa = CodTipoPessoa AND tppTipoFisJur = 1 and tppPesFisCadastro = 1"
                    sSql = sSql & " AND CodPerfil IN"
                    sSql = sSql & " (SELECT CodPerfil FROM SIS_USUARIO_PERFIL"
                    sSql = sSql & " WHERE CodUsuario = '" & Replace(UCase(mvarUsrNome), "'", "''") & "')"
            End Select
        End If

        RsADO = CR77LibLogin.HSIS.BDConexao.Execute(sSql, , 0)

        iPos = 0

        If Not RsADO.EOF Then
            If pModo = 1 Or pModo = 3 Or pModo = 5 Then
                pCbTpPess.AddItem("TODOS", -1)
                iPos = 1
            End If

            iPosTp = 0

            Do While Not RsADO.EOF
                'Adaptação Beneficiários Peculiar
                If Trim(sVlrParamBepe) = "CST0007" Then
                    ' Under CST0007, a type is kept only when its code appears anywhere in the
                    ' parameter text, meaning the InStr position is above 0. Other types jump to
                    ' Prox_pCbTpPess.
                    iAppCst0007 = CShort(InStr(sParamCST0007, RsADO.Fields("tppCodTipoPessoa").Value))

                    If iAppCst0007 = 0 Then
                        ' Skipped rows jump past the iPos increment, so iPos keeps matching the
                        ' real combo positions.
                        GoTo Prox_pCbTpPess
                    End If

                End If
                If Trim(RsADO.Fields("tppCodTipoPessoa").Value) = CR77LibLogin.HSIS.TipoPessoaPadrao Then
                    iPosTp = iPos
                End If  'Código default da tabela

                pCbTpPess.AddItem(RsADO.Fields("tppCodTipoPessoa").Value & "-" & RsADO.Fields("tppDenominacao").Value, -1)

                iPos = iPos + 1

Prox_pCbTpPess:

                RsADO.MoveNext()
            Loop

            pCbTpPess.ListIndex = iPosTp

        End If

		If Not RsADO Is Nothing Then RsADO.Close()
		RsADO = Nothing

	End Sub

	Public Sub CR_sCarregaTpPessLstBox(ByRef pLstTpPess As VB6CheckedListBox, pModo As Short)

		On Error Resume Next  'Comentar durante o desenvolvimento

		Dim sSql As String

		Dim sVlrParamBepe As String
		Dim sParamCST0007 As String
		Dim iAppCst0007 As Short

		'Restruturação do select para buscar as tabelas de Tipo Pessoa de acodo com a relação entre o
		'usuário x perfil x tipo pessoa

		'Implementação de Selecao dos Tipos de Pessoas que devem aparecer
        'para os cliente que utilizam o cst0007 conforme a tabela de parâmetros Beneficiários

        iAppCst0007 = CShort(CR77Lib.oFAD.CR_fGetParamGEF(0, "", 0, 6, sVlrParamBepe))
        If Trim(sVlrParamBepe) = "CST0007" Then
			'Pesquisa o parametro de beneficiarios
            iAppCst0007 = CShort(CR77Lib.oFAD.CR_fGetParamGEF(1, mvarCodEmpresa, 0, 609, sParamCST0007))
        End If

        Dim RsADO As Recordset

        If mvarUsrNivel = 0 Or (mvarUsrNivel > 0 And mvarTipoRestricao < 2) Then
            Select Case pModo
                Case 0    'Folha de pessoal
                    sSql = "SELECT * FROM TIPO_PESSOA WHERE tppTipoFisJur = 1"
                Case 2    'SEE
                    sSql = "SELECT * FROM TIPO_PESSOA"
                Case 4    'Tributario
                    sSql = "SELECT * FROM TIPO_PESSOA WHERE tppTipoFisJur = 1 and tppPesFisCadastro = 1"
            End Select
        Else
            Select Case pModo
                Case 0    'Folha de pessoal
                    sSql = "SELECT DISTINCT tppCodTipoPessoa, tppDenominacao FROM TIPO_PESSOA, SIS_PERFIL_TIPOPESSOA"
                    sSql = sSql & " WHERE tppCodTipoPessoa = CodTipoPessoa AND tppTipoFisJur = 1"
                    sSql = sSql & " AND CodPerfil IN"
                    sSql = sSql & " (SELECT CodPerfil FROM SIS_USUARIO_PERFIL"
                    sSql = sSql & " WHERE CodUsuario = '" & Replace(UCase(mvarUsrNome), "'", "''") & "')"
                Case 2    'SEE
                    sSql = "SELECT DISTINCT tppCodTipoPessoa, tppDenominacao FROM TIPO_PESSOA, SIS_PERFIL_TIPOPESSOA"
                    sSql = sSql & " WHERE tppCodTipoPessoa = CodTipoPessoa"
                    sSql = sSql & " AND CodPerfil IN"
                    sSql = sSql & " (SELECT CodPerfil FROM SIS_USUARIO_PERFIL"
                    sSql = sSql & " WHERE CodUsuario = '" & Replace(UCase(mvarUsrNome), "'", "''") & "')"
                Case 4    'Tributario
                    sSql = "SELECT DISTINCT tppCodTipoPessoa, tppDenominacao FROM TIPO_PESSOA, SIS_PERFIL_TIPOPESSOA"
                    sSql = sSql & " WHERE tppCodTipoPessoa = CodTipoPessoa AND tppTipoFisJur = 1 and tppPesFisCadastro = 1"
                    sSql = sSql & " AND CodPerfil IN"
                    sSql = sSql & " (SELECT CodPerfil FROM SIS_USUARIO_PERFIL"
                    sSql = sSql & " WHERE CodUsuario = '" & Replace(UCase(mvarUsrNome), "'", "''") & "')"
            End Select
        End If

        RsADO = CR77LibLogin.HSIS.BDConexao.Execute(sSql, , 0)

        If Not RsADO.EOF Then

            Do While Not RsADO.EOF
				'Adaptação Beneficiários Peculiar
                If Trim(sVlrParamBepe) = "CST0007" Then
                    ' The same CST0007 substring test as the combo version: types whose code does
                    ' not appear in parameter 609 are left out.
                    iAppCst0007 = CShort(InStr(sParamCST0007, RsADO.Fields("tppCodTipoPessoa").Value))

                    If iAppCst0007 = 0 Then
                        GoTo Prox_pCbTpPess
                    End If

                End If

                pLstTpPess.AddItem(RsADO.Fields("tppCodTipoPessoa").Value & "-" & RsADO.Fields("tppDenominacao").Value, -1)

Prox_pCbTpPess:

                RsADO.MoveNext()
            Loop

        End If

        ' Closed here because this routine has no Sair label. Resume Next carries execution to
        ' this point even after an error.
        If Not RsADO Is Nothing Then RsADO.Close()
        RsADO = Nothing

    End Sub
End Class
