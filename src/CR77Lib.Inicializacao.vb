' Startup, shutdown and lookup routines that share the global HSIS state and the oFAD, oErr,
' oAudit, oSegMgr and oModObj objects. CR_f77Inicializa runs a chain of checks in a fixed order:
' no prior run, system loaded, user access, custom ID, program data and station limit. Only when
' every check passes does it record entry in the audit log and arm the inactivity/hour timer.
' CR_f76ConfirmaEncerramento is the matching exit step, asking before closing and writing the exit
' to the audit log. The rest are independent helpers: grid row marking, path splitting, report
' path resolution, fare table rebuilding and database lookups.
#Region "Option/Imports"
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports VBLibrary.VB6Support
Imports VBLibrary.VB6Methods
Imports Microsoft.Win32
#End Region

Partial Module CR77Lib

	''' <summary>
	''' Win32 declaration bound to the ANSI GetWindowLongA entry point in USER32, with the window
	''' handle and index passed as 32-bit integers.
	''' </summary>
	Public Declare Function GetWindowLong Lib "USER32" Alias "GetWindowLongA" (ByVal hWnd As Integer, ByVal nIndex As Integer) As Integer

	''' <summary>
	''' A row counts as selected when its cells are bold. This toggles the bold state of row Linha
	''' and, if asked, clears bold from every other data row. Rows inside FixedRows are header rows
	''' and are ignored. Redraw is switched off during the cell-by-cell changes and restored at the
	''' end.
	''' </summary>
	Public Sub CR_77SelecionaLinhaGrid(ByRef Objeto As System.Object, ByVal Linha As Integer, ByVal DesmarcarOutras As Boolean)

		Dim i As Integer
		Dim j As Integer
		Dim FixedRows As Integer

		' Late binding through Object, allowed by Option Strict Off, so any grid exposing
		' FixedRows, Row, Col, Rows, Cols and CellFontBold works here.
		Dim Grid As Object = Objeto
		FixedRows = Grid.FixedRows

		If Linha >= FixedRows Then
			Grid.Redraw = False
			Grid.Row = Linha

			'FAZ O INVERSO DA SELEÇÃO DA LINHA
			For i = 0 To Objeto.Cols - 1
				Objeto.Col = i
				' Each cell is inverted on its own, so a row with mixed bold cells stays mixed,
				' only inverted.
				If Grid.CellFontBold = True Then
					Grid.CellFontBold = False
				Else
					Grid.CellFontBold = True
				End If
			Next i

			'DESMARCA AS LINHAS QUE NÃO FORAM SELECIONADAS CASO O ITEM DesmarcarOutras SEJA TRUE.
			If Grid.Rows > FixedRows + 1 And DesmarcarOutras = True Then
				' Only runs when there are at least two data rows. Whether a row is selected is
				' judged from column 0 alone.
				For j = FixedRows To Grid.Rows - 1
					Grid.Row = j
					Grid.Col = 0

					If Grid.CellFontBold = True And (j <> Linha) Then
						For i = 0 To Objeto.Cols - 1
							Objeto.Col = i
							Grid.CellFontBold = False
						Next i
					End If
				Next j
			End If
			' The clearing loop leaves Row on the last row, so the requested row is made current
			' again.
			Grid.Row = Linha

			Grid.Redraw = True
		End If

	End Sub

	''' <summary>
	''' Scans backwards for the last backslash. With pModo 0 it returns what follows it, otherwise
	''' what precedes it without the slash. For "C:\Dados\rel.rpt" the slash is at 9 of 16, giving
	''' "rel.rpt" or "C:\Dados". No backslash, or one only at position 1, gives "" in both modes, as
	''' does any runtime error.
	''' </summary>
	Public Function CR_fExtraiNomePath(ByVal pNomeCompleto As String, ByVal pModo As Short) As String

		Dim i As Short
		Dim sNome As String = ""

		'pModo = 0 - pega só o nome, <> 0 pega tudo menos o nome

		'// modo de erro .....
		On Error GoTo LError

		If Trim(pNomeCompleto) = "" Then
			Return ""
		End If

		i = Len(pNomeCompleto)
		Do While i >= 1
			If Mid(pNomeCompleto, i, 1) = Chr(92) Then 'Procura pela '\'
				Exit Do
			End If
			i = i - 1
		Loop

		If i - 1 > 0 Then
			If pModo = 0 Then
				sNome = Right(pNomeCompleto, Len(pNomeCompleto) - i)
			Else
				sNome = Left(pNomeCompleto, i - 1)
			End If
		Else
			sNome = ""
		End If

		CR_fExtraiNomePath = sNome
		Exit Function

LError:
		CR_fExtraiNomePath = ""
		Exit Function
	End Function
	''' <summary>
	''' Each check is nested inside the previous one. A failure shows its message and drops to
	''' L_Fim0, returning False. True is returned only after the entry has been recorded. On Error
	''' Resume Next lets a failing call continue to the next statement instead of aborting.
	''' </summary>
	Public Function CR_f77Inicializa(ByVal pRunning As Short, ByVal pCommand As String, ByVal pNroModulo As Short) As Boolean
		'//Rotina de iniciação do sistema.
		On Error Resume Next

		Dim bRetorno As Boolean

		'--------------------------------------------------------------------------------------

		Dim sCustom As String = ""
		Dim bRetlb, bPrest As Boolean
		Dim sDefModo As String = ""
		Dim sCodEstacao As String = ""

		bRetorno = False

		If pRunning Then
			'Aplicativo já iniciado
			oErr.CR_Msg(5, 16, "Inicialização.")
		Else
			'Carga dos Objetos e Variáveis Globais Cental e do Módulo
			If Not oModObj.CR_fSistemaInicializado() Then
				oErr.CR_Msg(23, 16, "Inicialização")
			Else
				' Access is granted only when the security manager returns exactly 1.
				If oSegMgr.CR_UsuarioTemAcesso(HSIS.UsrNome, HSIS.NroModulo) <> 1 Then
					oErr.CR_Msg(9, 16, "Inicialização")
				Else
					' Level 0 is named Supervisor. Every other level is named Operador.
					If HSIS.UsrNivel = 0 Then
						HSIS.UsrNomeNivel = "Supervisor"
					Else
						HSIS.UsrNomeNivel = "Operador"
					End If

					HSIS.CustomID = ""

					' CustomID is cleared first, so it stays empty when parameter 6 of the
					' enterprise group cannot be read. When read, it is stored upper-cased.
					If oFAD.CR_fGetParametrosSistema(CRLibFAD80.crEnumFAD_TipoGEF.crFAD_TGEF_EMPRESA, "", 0, 6, sCustom) Then
						HSIS.CustomID = UCase(sCustom)
					End If

					' Under a debugger the custom ID can be overridden. A blank answer keeps the
					' current value.
					If Debugger.IsAttached Then
						'O código só será exibido quando estiver executando no VS.
						Dim customInformado = InputBox("Para continuar utilizando o CST atual, deixe o campo vazio. Informe o CST que deseja utilizar: ", $"CustomID atual: {If(HSIS.CustomID = "", "NENHUM", HSIS.CustomID)}")
						If customInformado.Trim <> "" Then
							HSIS.CustomID = UCase(customInformado)
						End If
					End If
					' Program data is loaded from the application folder and executable name. If
					' this fails, the function returns False.
					bRetlb = CR_f76GetDadosPrograma(VisualBasic6_Support.App6.Path, VisualBasic6_Support.App6.EXEName)

					If bRetlb Then

						' Module 1 skips the empty-branch check. For other modules an empty branch
						' table only shows a message and startup continues.
						If Not HSIS.NroModulo = 1 Then
							If oModObj.CR_fCadFilialVazio() Then
								oErr.CR_Msg(149, 16, "Inicialização")
							End If
						End If

						'Le o estado da Linha Multi-estação
						bPrest = oFAD.CR_fGetOpcaoModulo(9, 11, sDefModo)
						' With option 9/11 set to "1", the station number is appended zero-padded,
						' e.g. station 42 gives "00042". Each numbered station then counts as a
						' separate station name.
						If Trim(sDefModo) = "1" Then
							sCodEstacao = Format6(HSIS.NroEstacao, "00000")
						Else
							sCodEstacao = ""
						End If

						'Verifica quantidade máxima de estações abertas
						If Not InIDE() Then
							' Checked only outside the IDE. A refusal is audited and returns False
							' before any module entry is saved.
							bPrest = oModObj.CR_f77VerifEntradaEstacao(HSIS.UsrNome, HSIS.NomeEstacao & sCodEstacao)
							If Not bPrest Then
								oAudit.CR_aCodEmpresa = "000"
								oAudit.CR_Registra("Entrada Cancelada por excesso de estações" & CR_vModulo(HSIS.NroModulo).Nome)
								GoTo L_Fim0
							End If
						End If

						'Grava a entrada no Módulo
						bPrest = oModObj.CR_f77SalvaEntradaModulo(HSIS.UsrNome, HSIS.NomeEstacao & sCodEstacao, HSIS.NroModulo)

						'Varivável para restrição de Tempo de Inatividade
						I_TempoMaxInatividade = 0

						' Option 9/6 holds the inactivity limit. A blank or non-numeric value
						' leaves it 0, which disables that control.
						bPrest = oFAD.CR_fGetOpcaoModulo(9, 6, sDefModo)
						If Trim(sDefModo) <> "" Then
							If IsNumeric6(Trim(sDefModo)) Then
								I_TempoMaxInatividade = CShort(Val(Trim(sDefModo)))
							End If
						End If

						'Trecho para restrição horária
						bPrest = oFAD.CR_fGetOpcaoModulo(9, 10, sDefModo)
						If Trim(sDefModo) = "1" Then
							I_RestricaoHorario = 1
						Else
							I_RestricaoHorario = 0
						End If

						'Ativando controles por tempo de inatividade/restrição horária
						If (I_TempoMaxInatividade > 0) Or (I_RestricaoHorario = 1) Then

							'Variável que determina a ação automática feita pela atualização
							I_ProcGeracaoAtivo = 0

							'Ativa o timer para fazer o controle de tempo de inatividade e restrição de horário.
							FMDI.Timer1.Interval = 1000
							' The timer ticks every second, but only when an inactivity limit or
							' hour restriction is active. Otherwise its state is left untouched.
							FMDI.Timer1.Enabled = True
						End If

						' Audit entries at startup and exit are written with company code "000".
						oAudit.CR_aCodEmpresa = "000"
						oAudit.CR_Registra("Entrada " & CR_vModulo(HSIS.NroModulo).Nome)

						CR_f77Inicializa = True   '//Sistema foi inicializado com SUCESSO.
						Exit Function
					End If

				End If
			End If
		End If

L_Fim0:
		CR_f77Inicializa = False '//Erro grave de inicialização, deve-se encerrar programa.
	End Function

	''' <summary>
	''' Tries up to three report folders in order: the per-company custom folder (parameter 31), the
	''' enterprise folder (parameter 5) and RELATS itself. The stack records which step built the
	''' current name. IniciaExecucao pops it to jump to that step's file-existence check. A missing
	''' file falls through to the next step; the RELATS result is returned without checking. A
	''' failed parameter read shows the error and exits with the result unassigned.
	''' </summary>
	Public Function CR_f76MontaNomeExterno(ByVal pArquivo As String, ByVal pCompleto As Boolean, ByVal pExtensao As Short) As String
		'// No caso do relatório ser completo o parâmetro pArquivo deve conter o nome

		Dim vFila As New Stack(Of Integer)
		Dim sNome As String = ""
		Dim sDiretorio As String
		Dim sNomeCompleto As String

		'// modo de erro .....
		On Error GoTo LError

		sNome = ""
		sDiretorio = ""
		sNomeCompleto = ""

		' Every candidate starts from the root folder plus "RELATS\".
		sNome = HSIS.DiretorioRoot & "RELATS\"

		'Relatórios Personalizados
		If oFAD.CR_fGetParametrosSistema(CType(1, CRLibFAD80.crEnumFAD_TipoGEF), HSIS.CodEmpresa, 0, 31, sDiretorio) Then
			If sDiretorio <> "" Then
				sNome = sNome & sDiretorio
				If Right(sNome, 1) <> "\" Then
					sNome = sNome & "\"
				End If
				' A configured folder that does not exist shows message 552 and moves on to the
				' next step.
				If Dir6(sNome, FileAttribute.Directory) = "" Then
					oErr.CR_Msg(552, 16, sNome)
				Else

					vFila.Push(1)  'Passo 1
					GoTo IniciaExecucao

				End If
			End If
		Else
			'//Sql Erro no acesso a tabela de parâmetros gerais
			oErr.CR_ExibeErros(oFAD.CR_CodErro, oFAD.CR_MsgErro, 16, "Monta nome do relatório", oFAD.CR_TipoErro)
			Exit Function
		End If

' Reached when step 1 is not configured, its folder is missing, or the file was not found there.
ETAPA3:

		sNome = HSIS.DiretorioRoot & "RELATS\"

		If oFAD.CR_fGetParametrosSistema(CRLibFAD80.crEnumFAD_TipoGEF.crFAD_TGEF_EMPRESA, "", 0, 5, sDiretorio) Then
			If sDiretorio <> "" Then
				sNome = sNome & sDiretorio
				If Right(sNome, 1) <> "\" Then
					sNome = sNome & "\"
				End If
				If Dir6(sNome, FileAttribute.Directory) = "" Then
					oErr.CR_Msg(552, 16, sNome)
				Else

					vFila.Push(2)  'Passo 2
					GoTo IniciaExecucao

				End If
			End If
		Else
			'//Sql Erro no acesso a tabela de parâmetros gerais
			oErr.CR_ExibeErros(oFAD.CR_CodErro, oFAD.CR_MsgErro, 16, "Monta nome do relatório", oFAD.CR_TipoErro)
			Exit Function
		End If

' Last fallback: the bare RELATS folder.
ETAPA6:

		sNome = HSIS.DiretorioRoot & "RELATS\"

		vFila.Push(3)  'Passo 3
		GoTo IniciaExecucao

ETAPA1:

		If Dir6(sNomeCompleto, FileAttribute.Normal) = "" Then
			GoTo ETAPA3
		End If
		GoTo ETAPA9

ETAPA4:

		If Dir6(sNomeCompleto, FileAttribute.Normal) = "" Then
			GoTo ETAPA6
		End If

ETAPA9:

		' The resolved name is passed through setRealPath before being returned.
		CR_f76MontaNomeExterno = setRealPath(sNomeCompleto)
		Exit Function

LSair:
		Exit Function

LError:
		oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Monta nome do relatório")
		CR_f76MontaNomeExterno = ""
		Resume LSair

' Builds the file name. pCompleto uses pArquivo as given. Otherwise pExtensao 1 appends "_o.rtx"
' and any other value "_o.rpt", e.g. "FOLHA" becomes "...RELATS\FOLHA_o.rpt".
IniciaExecucao:

		If Right(sNome, 1) <> "\" Then
			sNome = sNome & "\"
		End If

		If pCompleto Then
			sNomeCompleto = sNome & pArquivo
		Else
			If pExtensao = 1 Then
				sNomeCompleto = sNome & pArquivo & "_o.rtx" 'Versão no formato .rtx
			Else
				sNomeCompleto = sNome & pArquivo & "_o.rpt" 'Versão no formato .rpt
			End If

		End If

		' Every jump here pushes a step first. An empty stack raises error 3, which LError reports
		' and turns into "".
		If vFila.Count = 0 Then
			Err.Raise(3)
		End If

		Select Case vFila.Pop

			Case 1
				GoTo ETAPA1

			Case 2
				GoTo ETAPA4

			Case 3
				GoTo ETAPA9

		End Select
	End Function


	''' <summary>
	''' Rebuilds the company's current-fare rows. The old rows are deleted, then prices are read per
	''' line, newest first, and one row per line is saved. The result is 0 on success and -1 on any
	''' failure or when no price rows exist.
	''' </summary>
	Public Function CR_fTratPassAtu() As Short
		'// rotina para cálculo de diferença de passagens ..... atualiza tabela .....
		'// Retorna: '0' caso tenha atualizado ok ...
		'// Retorna: -1 caso tenha ocorrido algum erro ...

		Dim rTabela As ADODB.Recordset
		Dim vCodLinha As String
		Dim sSQL As String
		Dim vNroLinha As Short
		Dim vDataPreco As String
		Dim vValorPassagem As Double
		Dim vValorPassagemANT As Double

		Dim objLinhaPrcAtu As New oLinhaPrcAtu
		SetaConexao(objLinhaPrcAtu.BD)
		objLinhaPrcAtu.TipoBanco = HSIS.BDClasse

		On Error GoTo LError

		CR_fTratPassAtu = -1

		With objLinhaPrcAtu
			.CodEmpresa = HSIS.CodEmpresa
			' Delete then MontaSet must both report Retorno 0. Otherwise the function exits with
			' -1.
			.Exclui()

			If .Retorno <> 0 Then
				GoTo LExit
			End If

			.MontaSet()

			If .Retorno <> 0 Then
				GoTo LExit
			End If

		End With

		'// Pesquisa as linhas de passagem ...

		If vT.TpVale = -1 Then
			' Current-fare mode takes all lines, limited to prices up to dtInicio when that date
			' is filled.
			sSQL = "SELECT * FROM LINHA, LINHA_PRECO "
			sSQL = sSQL & " WHERE LINHA.linCodLinha = LINHA_PRECO.lprCodLinha "
			If Trim(vT.dtInicio) <> "" Then
				sSQL = sSQL & " AND lprDataPreco <= " & oLib.CR_FormatData(vT.dtInicio, HSIS.BDClasse)
			End If
			sSQL = sSQL & " ORDER BY lprCodLinha ASC, lprDataPreco DESC"
		Else
			' Period mode takes only line LinCompl with passage type '3' and prices up to dtFim.
			sSQL = "SELECT * FROM LINHA, LINHA_PRECO "
			sSQL = sSQL & " WHERE LINHA.linCodLinha = LINHA_PRECO.lprCodLinha "
			sSQL = sSQL & " AND lprDataPreco <= " & oLib.CR_FormatData(vT.dtFim, HSIS.BDClasse)
			sSQL = sSQL & " AND linTipoPassagem = '3' "
			sSQL = sSQL & " AND linCodLinha = '" & Replace(vT.LinCompl, "'", "''") & "'"
			sSQL = sSQL & " ORDER BY lprCodLinha ASC, lprDataPreco DESC"
		End If

		rTabela = HSIS.BDConexao.Execute(sSQL)

		If rTabela.EOF Then
			CR_fTratPassAtu = -1 '// não encontrou registros a serem processados .....
			GoTo LExit
		End If

		vNroLinha = 0 '// utilizada para controlar a primeira rodada dos selects abaixo ....

		'// caso esteja gerando um passagens atuais .....
		'// e não cálculo entre 2 datas .....
		If vT.TpVale = -1 Then
			'// caso tenha gerado mais de 1 preço para a mesma linha. Insere o primeiro e mais atual ...

			While Not rTabela.EOF

				vCodLinha = rTabela.Fields("lprCodLinha").Value
				' Inner loop consumes all rows of one line. Since dates are descending, the first
				' row is the newest price, and vNroLinha = 1 stops later rows being saved.
				While rTabela.Fields("lprCodLinha").Value = vCodLinha

					If vNroLinha = 0 Then

						objLinhaPrcAtu.CodEmpresa = HSIS.CodEmpresa
						objLinhaPrcAtu.CodLinha = rTabela.Fields("lprCodLinha").Value
						objLinhaPrcAtu.DataPreco = rTabela.Fields("lprDataPreco").Value
						objLinhaPrcAtu.ValorPassagem = oLib.CR_fFormataValor(rTabela.Fields("lprValorPassagem").Value)

						With objLinhaPrcAtu
							.Salva()
							If .Retorno <> 0 Then
								GoTo LExit
							End If
						End With

						vNroLinha = 1
					End If

					rTabela.MoveNext()
					' EOF is tested right after MoveNext because the While condition reads Fields,
					' which fails at EOF.
					If rTabela.EOF Then Exit While

				End While
				vNroLinha = 0

			End While

			'// caso seja selecionado os preços vigentes entre 2 datas .....
		Else
			While Not rTabela.EOF

				vCodLinha = rTabela.Fields("lprCodLinha").Value

				While rTabela.Fields("lprCodLinha").Value = vCodLinha

					If vNroLinha = 0 Then '// a primeira chamada .....
						' Dates are compared as "yyyy/mm/dd" strings so text order matches date
						' order. A newest price on or before dtInicio marks state 3, meaning no
						' change in the period and nothing saved.
						If Format6(rTabela.Fields("lprDataPreco").Value, "yyyy/mm/dd") <= Format6(vT.dtInicio, "yyyy/mm/dd") Then
							vNroLinha = 3 '// não calcula nada q já tem o preço de entrada ....
						Else
							' State 1 keeps the newest price that began after dtInicio and sets
							' vT.DtPesq to its date.
							vDataPreco = rTabela.Fields("lprDataPreco").Value
							vValorPassagem = oLib.CR_fFormataValor(rTabela.Fields("lprValorPassagem").Value)
							vT.DtPesq = rTabela.Fields("lprDataPreco").Value
							vNroLinha = 1
						End If

					ElseIf vNroLinha = 1 Then
						'// segunda chamada .....
						vValorPassagemANT = oLib.CR_fFormataValor(rTabela.Fields("lprValorPassagem").Value)
						' State 2 keeps the next older price, the one in force before the change.
						vNroLinha = 2
					End If

					rTabela.MoveNext()
					If rTabela.EOF Then Exit While

				End While

				' Saves the increase. Prices 5.00 then 4.20 save 0.80. With only one row the older
				' value is 0, so the full price is saved. A drop such as 4.50 to 4.00 is clamped
				' to 0.
				If vNroLinha = 1 Or vNroLinha = 2 Then

					'// executa o insert a tabela_linha .....
					objLinhaPrcAtu.CodEmpresa = HSIS.CodEmpresa
					objLinhaPrcAtu.CodLinha = vCodLinha
					objLinhaPrcAtu.DataPreco = vDataPreco

					With objLinhaPrcAtu
						objLinhaPrcAtu.ValorPassagem = If((vValorPassagem - vValorPassagemANT) < 0, 0, (vValorPassagem - vValorPassagemANT))
						.Salva()
						If .Retorno <> 0 Then
							GoTo LExit
						End If
					End With

				End If

				' Per-line state is reset so the next line starts in state 0.
				vCodLinha = ""
				vDataPreco = ""
				vValorPassagem = 0
				vValorPassagemANT = 0
				vNroLinha = 0

			End While

		End If

		CR_fTratPassAtu = 0 '// foi executado tudo com sucesso .....

LExit:

		' Every exit, including the error path via Resume LExit, closes the recordset here.
		If Not rTabela Is Nothing Then
			rTabela.Close()
		End If
		rTabela = Nothing

		Exit Function

LError:
		oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração Preços de Passagens")
		CR_fTratPassAtu = -1 '// não encontrou registros a serem processados .....
		Resume LExit

	End Function

	''' <summary>
	''' Returns the profile's privilege string from the security manager. If the call fails or
	''' returns False, the result is never assigned, so the "0000" starting buffer is not what the
	''' caller receives.
	''' </summary>
	Public Function CR_f763GetPrivDoPerfil(ByVal pCodPerfil As String) As String
		'Objetivo : Obter os privilégios do perfil apartir do código.
		'*********************************************************************

		'Tratamento de erros.
		On Error Resume Next

		Dim sResultado As String = "0000"

		With oSegMgr
			If (.CR_GetPrivilegiosDoPerfil(pCodPerfil, sResultado)) Then
				CR_f763GetPrivDoPerfil = sResultado
			End If
		End With
	End Function

	''' <summary>
	''' Fills IC with the job title and CBO code for pCargo. A missing row clears both fields but
	''' still returns True. False comes only from a runtime error, after the message is shown.
	''' </summary>
	Public Function CR_f76GetInfoCargo(ByVal pCargo As String, ByRef IC As TD_InfoCargo) As Boolean
		'Tratamento de erros.
		On Error GoTo LFim0

		Dim rTabela As ADODB.Recordset
		Dim sSQL As String
		Dim bOK As Boolean


		sSQL = "SELECT * FROM CES_CARGO "
		bOK = False

		' The company filter comes from the global P_EmpCargo, not from a parameter.
		sSQL = sSQL & " WHERE CodEmpresa='" & Replace(P_EmpCargo, "'", "''") & "'"

		sSQL = sSQL & " AND CodCargo='" & Replace(pCargo, "'", "''") & "'"

		rTabela = HSIS.BDConexao.Execute(sSQL)

		If Not rTabela.EOF Then
			IC.Nome = rTabela.Fields("Denominacao").Value
			IC.CodCBO = rTabela.Fields("CodCBO").Value
		Else
			IC.Nome = ""
			IC.CodCBO = ""
		End If

		bOK = True 'Indica que a operação obteve sucesso.

LFim:

		If Not rTabela Is Nothing Then rTabela.Close()
		rTabela = Nothing

		CR_f76GetInfoCargo = bOK

		'*********************************************************************
		Exit Function
LFim0:
		oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Busca Inform. do Cargo", 0)

		bOK = False

		Resume LFim
	End Function

	''' <summary>
	''' Finds the newest exported or errored remuneration record that has a receipt number for the
	''' company, period, key and environment. It must be joined to a receipt-level row for
	''' pideRecPgto. The result is True only if that newest row is marked 'S'.
	''' </summary>
	Public Function CR_f77VerifInfS2299(ByVal pCodEmpresa As String, ByVal pCompetencia As Integer, ByVal pchvIdentificacao As String,
											ByVal pideRecPgto As String, ByVal pgTipoAmbAtualeSocial As Integer) As Boolean

		'Tratamento de erros.
		On Error GoTo LFim0

		Dim rTabela As ADODB.Recordset
		Dim sSQL As String
		Dim bOK As Boolean

		sSQL = "SELECT * FROM ESO_S2299_REMUN REM, ESO_S2299_REMUN_REC REMREC"
		bOK = False

		sSQL = sSQL & " WHERE "
		sSQL = sSQL & " REM.CodEmpresa ='" & Replace(pCodEmpresa, "'", "''") & "'"
		sSQL = sSQL & " AND REM.Competencia = " & pCompetencia
		sSQL = sSQL & " AND REM.chvIdentificacao ='" & Replace(pchvIdentificacao, "'", "''") & "'"
		sSQL = sSQL & " AND (REM.Exportado = 'S' OR REM.Exportado = 'E')"
		sSQL = sSQL & " AND REM.tpAmb = " & pgTipoAmbAtualeSocial
		sSQL = sSQL & " AND REM.nrReciboRetorno Is not Null"
		' For database class 1, rows whose receipt number is an empty string are not filtered out.
		If HSIS.BDClasse <> 1 Then 'Mysql e postgres não entende o "<>" com valores vazios.
			sSQL = sSQL & " AND REM.nrReciboRetorno <> ''"
		End If

		sSQL = sSQL & " AND REM.DataGeracao = REMREC.DataGeracao"
		sSQL = sSQL & " AND REM.HoraGeracao = REMREC.HoraGeracao"
		sSQL = sSQL & " AND REM.CodEmpresa = REMREC.CodEmpresa"
		sSQL = sSQL & " AND REM.Competencia = REMREC.Competencia"
		sSQL = sSQL & " AND REM.chvIdentificacao = REMREC.chvIdentificacao"
		sSQL = sSQL & " AND REMREC.ideRecPgto ='" & Replace(pideRecPgto, "'", "''") & "'"

		sSQL = sSQL & " ORDER BY REM.DataGeracao DESC, REM.HoraGeracao DESC, REM.nrReciboRetorno DESC"

		rTabela = HSIS.BDConexao.Execute(sSQL)

		If Not rTabela.EOF Then
			' Only the first row of the descending order is checked, so an older 'S' behind a
			' newer 'E' still gives False.
			If rTabela.Fields("Exportado").Value = "S" Then
				bOK = True
			Else
				bOK = False
			End If
		Else
			bOK = False
		End If

LFim:

		If Not rTabela Is Nothing Then rTabela.Close()
		rTabela = Nothing

		CR_f77VerifInfS2299 = bOK

		'*********************************************************************
		Exit Function
LFim0:
		oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "VerifInfEventoS2299", 0)

		bOK = False

		Resume LFim
	End Function

	''' <summary>
	''' Returns True when the user declines, meaning the module should stay open. The prompt appears
	''' only when the registry value is "1". Otherwise the exit is audited straight away with user
	''' ID "@@" and a "$$"-prefixed text.
	''' </summary>
	Public Function CR_f76ConfirmaEncerramento() As Boolean

		Dim bRetorno As Boolean
		Dim sConfirma As String = ""

		bRetorno = False

		' Opened read-only. A missing key leaves sConfirma empty, which turns the prompt off.
		Dim oChave As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\\Mitadex\\8.0\\Aplicativo", False)
		If Not IsNothing(oChave) Then
			sConfirma = CStr(oChave.GetValue("ConfirmaFechamModulo"))
			oChave.Close()
		End If

		If sConfirma = "1" Then
			HSIS.ConfEncModulo = 1
		Else
			HSIS.ConfEncModulo = 0
		End If

		If HSIS.ConfEncModulo = 1 Then
			' DefaultButton2 makes No the default answer, so pressing Enter keeps the module open.
			If MsgBox6("Deseja encerrar o Módulo de" & vbCrLf & CR_vModulo(HSIS.NroModulo).Nome, MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, "Confirmação de Saída") = MsgBoxResult.No Then
				bRetorno = True
			Else
				oAudit.CR_aCodEmpresa = "000"
				oAudit.CR_Registra("Saída " & CR_vModulo(HSIS.NroModulo).Nome)
			End If
		Else
			oAudit.CR_aCodEmpresa = "000"
			oAudit.CR_aUserID = "@@"
			oAudit.CR_Registra("$$Saída " & CR_vModulo(HSIS.NroModulo).Nome)
		End If

		Return bRetorno
	End Function

End Module
