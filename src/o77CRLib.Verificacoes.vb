' Runs yes-or-no checks against the database over HSIS.BDConexao, plus one update that marks a
' preliminary registration as admitted. Each function builds its SQL by concatenation and executes
' it. Most of them decide from whether the recordset is at EOF; a few read the first row's fields.
' The plain-SQL checks double single quotes in string arguments. The two user checks instead write
' $[...] and % markers, pass the text to oSQL.CR_Traduz, and run only oSQL.CR_SQLGerado when
' translation succeeds. Errors jump to Trap, which usually sets a failure result and resumes at
' SAI, where a recordset that was opened is closed.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports RotAnu.CR77Lib
Imports RotAnu.CR77LibLogin
Imports VBLibrary
Partial Friend Class o77CRLib
	
       Public Function CR_f77VerifEntradaEstacao(ByVal pUserID As String, ByVal pNomeEstacao As String) As Boolean
           Dim lStrSQL As String
           Dim lRst As ADODB.Recordset
           Dim lStrProcGeraPonto As String
           Dim lShtProcGeraPonto As Short

           On Error GoTo Trap

           ' Defaults to True, so entry is allowed when the option is blank, non-numeric or zero,
           ' or when the user is already linked to this station.
           CR_f77VerifEntradaEstacao = True

           lStrSQL = ""

           lStrProcGeraPonto = ""
           lShtProcGeraPonto = 0

           ' Reads a module option as text. Val turns a numeric value such as "3" into the limit
           ' 3; anything else leaves the limit at 0, which skips every query below.
           Call oFAD.CR_fGetOpcaoModulo(9, 5, lStrProcGeraPonto)
           If Trim(lStrProcGeraPonto) <> "" Then
               If VB6Methods.IsNumeric6(Trim(lStrProcGeraPonto)) Then lShtProcGeraPonto = Val(lStrProcGeraPonto)
           End If


           ' A nonzero value caps how many stations a user may have: a user not yet linked to this
           ' station is refused once their linked stations already reach the cap.
           If lShtProcGeraPonto <> 0 Then

               lStrSQL = "SELECT * FROM SIS_USUARIO_ESTACAO "
               ' The user code is upper-cased before being embedded; the $[...] markers are left
               ' for oSQL.CR_Traduz to turn into the SQL that is actually executed.
               lStrSQL = lStrSQL & " WHERE Codigo=$[" & UCase(pUserID)
               lStrSQL = lStrSQL & "] AND Estacao=$[" & pNomeEstacao
               lStrSQL = lStrSQL & "]"

               If oSQL.CR_Traduz(lStrSQL, False) Then
                   lRst = HSIS.BDConexao.Execute(oSQL.CR_SQLGerado)
               Else
                   Call oErr.CR_ExibeErros(1019, oSQL.CR_MsgErro & vbNewLine & oSQL.CR_SQLGerado, 16, "VerificaEntradaEstação", 0)
                   GoTo SAI
               End If

               ' EOF means this user-station pair is not registered, and only then are the user's
               ' other stations counted.
               If lRst.EOF Then
                   lStrSQL = "SELECT DISTINCT Estacao FROM SIS_USUARIO_ESTACAO "
                   lStrSQL = lStrSQL & " WHERE Codigo=$[" & UCase(pUserID)
                   lStrSQL = lStrSQL & "]"

                   If oSQL.CR_Traduz(lStrSQL, False) Then
                       ' The first recordset is closed before lRst is reused, so SAI has only the
                       ' second one left to close.
                       lRst.Close()
                       lRst = Nothing
                       lRst = HSIS.BDConexao.Execute(oSQL.CR_SQLGerado)
                   Else
                       Call oErr.CR_ExibeErros(1019, oSQL.CR_MsgErro & vbNewLine & oSQL.CR_SQLGerado, 16, "VerificaEntradaEstação", 0)
                       GoTo SAI
                   End If
                   Dim lShtControle As Short
                   lShtControle = 0
                   ' Rows are counted by stepping through them; DISTINCT makes each station count
                   ' once.
                   Do While Not lRst.EOF
                       lShtControle += 1
                       lRst.MoveNext()
                   Loop

                   ' Example: limit 2, user linked to stations A and B, entering at C. The count
                   ' is 2 >= 2, so message 848 is shown and entry is refused. With only A linked,
                   ' the count is 1 and entry passes.
                   If lShtControle >= lShtProcGeraPonto Then
                       Call oErr.CR_Msg(848, 16, "Inicialização")
                       CR_f77VerifEntradaEstacao = False
                   End If

               End If

           End If

SAI:
           ' Every exit comes through here, including the zero-limit and translation-failure paths
           ' where lRst may still be Nothing, hence the guard before Close.
           If Not lRst Is Nothing Then lRst.Close()
           lRst = Nothing

           Exit Function
Trap:
           ' A runtime error is shown and turns the result into False, so a failure refuses entry.
           Call oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "VerificaEntradaEstação", 0)
           CR_f77VerifEntradaEstacao = False
           Resume SAI


       End Function

       '-------------------------------------------------------------------------------------------------------
       '---------------------
       Public Function CR_f77VerifExameGHECargos(ByVal pEmpExMed As String, ByVal pCodExMed As String, ByVal pEmpCargo As String, ByVal pCodcargo As String) As Boolean
           Dim lStrSQL As String
           Dim lRst As ADODB.Recordset

           On Error GoTo Trap

           ' Checks whether the exam is configured, for the given company pair, on a group
           ' (sgcCodGHE) that GSE_CARGO_VINC links to the given cargo code. Any joined row makes
           ' the result True.
           lStrSQL = "SELECT GSE_CARGO_VINC.CodCargo FROM  SAU_EXM_GHE_CARGOS, GSE_CARGO_VINC "

           CR_f77VerifExameGHECargos = False

           lStrSQL = lStrSQL & " WHERE SAU_EXM_GHE_CARGOS.sgcCodEmpresa = '" & Replace(pEmpExMed, "'", "''") & "'"
           lStrSQL = lStrSQL & " AND SAU_EXM_GHE_CARGOS.sgcCodExameMedico = '" & Replace(pCodExMed, "'", "''") & "'"
           lStrSQL = lStrSQL & " AND SAU_EXM_GHE_CARGOS.sgcCodEmpresaCargo = '" & Replace(pEmpCargo, "'", "''") & "'"

           lStrSQL = lStrSQL & " AND SAU_EXM_GHE_CARGOS.sgcCodEmpresaCargo = GSE_CARGO_VINC.CodEmpresa"
           lStrSQL = lStrSQL & " AND SAU_EXM_GHE_CARGOS.sgcCodGHE = GSE_CARGO_VINC.CodGSE"
           lStrSQL = lStrSQL & " AND GSE_CARGO_VINC.CodCargo = '" & Replace(pCodcargo, "'", "''") & "'"

           lRst = HSIS.BDConexao.Execute(lStrSQL)

           ' Only existence matters; the first fetch reaching a row is enough.
           If Not lRst.EOF Then
               CR_f77VerifExameGHECargos = True
           End If

SAI:
           If Not lRst Is Nothing Then lRst.Close()
           lRst = Nothing

           Exit Function

Trap:
           ' No message is shown; an error simply reads as "not linked".
           CR_f77VerifExameGHECargos = False
           Resume SAI

       End Function

       Public Function CR_f77VerifExameGHECargosLot(ByVal pEmpExMed As String, ByVal pCodExMed As String, ByVal pEmpCargo As String, ByVal pCodcargo As String) As Boolean
           Dim lStrSQL As String
           Dim lRst As ADODB.Recordset

           On Error GoTo Trap

           ' Same test as CR_f77VerifExameGHECargos, but the group-to-cargo link comes from
           ' GHE_LOTACAO_CARGO, joined on CodEmpCargo and CodGHE instead.
           lStrSQL = "SELECT GHE_LOTACAO_CARGO.CodCargo FROM  SAU_EXM_GHE_CARGOS, GHE_LOTACAO_CARGO "

           CR_f77VerifExameGHECargosLot = False

           lStrSQL = lStrSQL & " WHERE SAU_EXM_GHE_CARGOS.sgcCodEmpresa = '" & Replace(pEmpExMed, "'", "''") & "'"
           lStrSQL = lStrSQL & " AND SAU_EXM_GHE_CARGOS.sgcCodExameMedico = '" & Replace(pCodExMed, "'", "''") & "'"
           lStrSQL = lStrSQL & " AND SAU_EXM_GHE_CARGOS.sgcCodEmpresaCargo = '" & Replace(pEmpCargo, "'", "''") & "'"

           lStrSQL = lStrSQL & " AND SAU_EXM_GHE_CARGOS.sgcCodEmpresaCargo = GHE_LOTACAO_CARGO.CodEmpCargo"
           lStrSQL = lStrSQL & " AND SAU_EXM_GHE_CARGOS.sgcCodGHE = GHE_LOTACAO_CARGO.CodGHE"
           lStrSQL = lStrSQL & " AND GHE_LOTACAO_CARGO.CodCargo = '" & Replace(pCodcargo, "'", "''") & "'"

           lRst = HSIS.BDConexao.Execute(lStrSQL)

           If Not lRst.EOF Then
               CR_f77VerifExameGHECargosLot = True
           End If

SAI:
           If Not lRst Is Nothing Then lRst.Close()
           lRst = Nothing

           Exit Function

Trap:
           ' As in the sibling check, an error silently yields False.
           CR_f77VerifExameGHECargosLot = False
           Resume SAI

       End Function

       '-------------------------------------------------------------------------------------------------------
       '       23/02/2012  (VERIFICA ADMISSAO PENDENTE)
       '-------------------------------------------------------------------------------------------------------
       Public Function CR_f77VerifAdmPendentes(ByVal pEmp As String) As Boolean
           Dim lStrSQL As String
           Dim lRst As ADODB.Recordset

           On Error GoTo Trap

           ' Returns True when the company has at least one row with Gerado = 1 and Admitido = 0,
           ' meaning generated but not yet admitted.
           lStrSQL = "SELECT * FROM  ESO_REG_PRELIMINAR"

           CR_f77VerifAdmPendentes = False

           lStrSQL = lStrSQL & " WHERE CodEmpresa = '" & Replace(pEmp, "'", "''") & "'"
           lStrSQL = lStrSQL & " AND Gerado = 1"
           lStrSQL = lStrSQL & " AND Admitido = 0"

           lRst = HSIS.BDConexao.Execute(lStrSQL)

           If Not lRst.EOF Then
               CR_f77VerifAdmPendentes = True
           End If

SAI:
           If Not lRst Is Nothing Then lRst.Close()
           lRst = Nothing

           Exit Function

Trap:
           ' A query error returns False, which callers cannot tell apart from "no pending rows".
           CR_f77VerifAdmPendentes = False
           Resume SAI
       End Function
       '-------------------------------------------------------------------------------------------------------
       '---------------------------------------------------------------------------------------------------
       '       24/02/2012
       '---------------------------------------------------------------------------------------------------
       Public Function CR_f77SetaAdmRegPrelim(ByVal pEmp As String, ByVal pNroCPF As String, ByVal pDtAdmissao As String) As Boolean
           Dim lStrSQL As String
           Dim lRst As ADODB.Recordset

           On Error GoTo Trap

           ' Sets Admitido to 1 on the rows matching company, CPF and admission date; those rows
           ' then no longer count in CR_f77VerifAdmPendentes.
           lStrSQL = "UPDATE ESO_REG_PRELIMINAR SET "

           CR_f77SetaAdmRegPrelim = False

           lStrSQL = lStrSQL & "Admitido = 1"

           lStrSQL = lStrSQL & " WHERE CodEmpresa='" & Replace(pEmp, "'", "''") & "'"
           lStrSQL = lStrSQL & " AND NroCPF = '" & Replace(pNroCPF, "'", "''") & "'"
           ' The date literal is produced by CR77Lib.oLib.CR_FormatData according to
           ' mvarTipoBanco, not embedded as raw text.
           lStrSQL = lStrSQL & " AND DtAdmissao=" & CR77Lib.oLib.CR_FormatData(pDtAdmissao, mvarTipoBanco)

           HSIS.BDConexao.Execute(lStrSQL)

           ' True means the statement ran without raising an error. An UPDATE that matches no row
           ' still returns True.
           CR_f77SetaAdmRegPrelim = True

SAI:
           If Not lRst Is Nothing Then lRst.Close()
           lRst = Nothing

           Exit Function

Trap:
           CR_f77SetaAdmRegPrelim = False
           Resume SAI
       End Function
       '---------------------------------------------------------------------------------------------------
       '       FUNCAO PARA VERIFICAR SE O CURSO PERTENCE AO GRUPO DE CURSOS SELECIONADO
       '           07/10/2014 14:00 PM
       '---------------------------------------------------------------------------------------------------
       Public Function CR_f77VerifGrupoCursos(ByVal pEmp As String, ByVal pCodCurso As String, ByVal pCodGrupoCurso As String) As Boolean
           Dim lStrSQL As String = ""
           Dim lRst As ADODB.Recordset

           On Error GoTo Trap

           ' The result is held in lBlnExiste and copied to the return value at SAI, so the normal
           ' and error paths share one assignment.
           Dim lBlnExiste As Boolean = False

           lStrSQL = "SELECT * FROM TRN_CURSO_GRUPO_VINC "
           lStrSQL = lStrSQL & " WHERE CodEmpresa = '" & Replace(pEmp, "'", "''") & "'"
           lStrSQL = lStrSQL & " AND CodCurso = '" & Replace(pCodCurso, "'", "''") & "'"
           lStrSQL = lStrSQL & " AND CodCursoGrupo='" & Replace(pCodGrupoCurso, "'", "''") & "'"

           lRst = HSIS.BDConexao.Execute(lStrSQL)

           ' Any row linking the course to the group for that company is enough for True.
           If Not lRst.EOF Then lBlnExiste = True

SAI:
           CR_f77VerifGrupoCursos = lBlnExiste

           If Not lRst Is Nothing Then lRst.Close()
           lRst = Nothing
           Exit Function

Trap:
           ' Clearing lBlnExiste before resuming makes SAI return False after an error.
           lBlnExiste = False
           Resume SAI

       End Function
       '---------------------------------------------------------------------------------------------------
       '       FUNCAO PARA VERIFICAR SE A DATA DO PONTO É UM FERIADO
       '           04/11/2015 16:12 PM
       '---------------------------------------------------------------------------------------------------
       Public Function CR_f77VerificaFeriado(ByVal pEmp As String, ByVal pData As String, ByVal pCodPessoa As Integer) As Boolean
           '---------------------------------------------------------------------------------------------------

           Dim lStrSQL As String = ""
           Dim lRst As ADODB.Recordset

           On Error GoTo Trap

           CR_f77VerificaFeriado = False


           ' A value IsDate6 rejects skips the query and leaves the result False.
           If VB6Methods.IsDate6(pData) Then

               ' Joins the person's schedule (pffCodHorario) to RGL_HORARIO and then to the
               ' calendar of that schedule's group. It looks for an entry on the given day for the
               ' company.
               lStrSQL = "SELECT C.TipoOcorrencia, C.Dia "
               lStrSQL = lStrSQL & " FROM PESSOA_FIS_FUNC,RGL_HORARIO_CALENDARIO C,RGL_HORARIO H"
               lStrSQL = lStrSQL & " WHERE pffCodPessoa=" & pCodPessoa
               lStrSQL = lStrSQL & " AND pffCodHorario=H.CodHorario"
               lStrSQL = lStrSQL & " AND H.CodGrupo=C.CodGrupo"
               lStrSQL = lStrSQL & " AND C.CodEmpresa='" & Replace(pEmp, "'", "''") & "'"
               lStrSQL = lStrSQL & " AND C.CodEmpresa=H.CodEmpresa"
               lStrSQL = lStrSQL & " AND C.Dia = " & CR77Lib.oLib.CR_FormatData(pData, mvarTipoBanco)
               ' Calendar entries with TipoOcorrencia 4 are excluded; any other occurrence type on
               ' that day makes the result True.
               lStrSQL = lStrSQL & " AND C.TipoOcorrencia <> 4"
               lRst = HSIS.BDConexao.Execute(lStrSQL)

               If Not lRst.EOF Then
                   CR_f77VerificaFeriado = True
               Else
                   CR_f77VerificaFeriado = False
               End If


           End If

SAI:
           ' When the date was rejected, lRst was never assigned, which the Nothing guard covers.
           If Not lRst Is Nothing Then lRst.Close()
           lRst = Nothing
           Exit Function

Trap:
           ' Errors are passed to CR_TrataErros, whose return value is ignored here; the result
           ' stays False.
           Call oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Verifica Feriado")
           CR_f77VerificaFeriado = False
           Resume SAI

       End Function
       '-------------------------------------------------------------------------------------------------------
       'Esta função verifica se o usuário está sem entrar nos horários administrativamente restritos 
       '   a ele.
       '-------------------------------------------------------------------------------------------------------
       Public Function CR_f77VerificaRestrHorario(ByVal pUserID As String, ByVal pProcGeracaoAtivo As Short) As Boolean

           Dim lRst As ADODB.Recordset
           Dim lStrSQL As String
           Dim lShtDiaSemana As Short
           Dim lStrHora As String
           Dim n As Short
           Dim lShtHoraRest As Short
           Dim lShtMinutoRest As Short
           Dim lStrHoraAtual As String

           On Error GoTo Trap

           lStrSQL = "SELECT PR.* FROM SIS_PERFIL_RESTRICAO PR, SIS_USUARIO_PERFIL UP, SIS_PERFIL P"
           ' Weekday with Sunday as first day gives 1 for Sunday through 7 for Saturday, the value
           ' matched against PR.DiaSemana.
           lShtDiaSemana = Weekday(Today, FirstDayOfWeek.Sunday)
           ' The current time as text is cut to HHMM: 14:05:30 gives Left 14 and Mid(4,2) 05, so
           ' lStrHora is "1405". This assumes the text form has two-digit hours and a separator at
           ' position 3.
           lStrHora = TimeOfDay
           lStrHora = VB.Left(lStrHora, 2) & Mid(lStrHora, 4, 2)

           CR_f77VerificaRestrHorario = False

           ' Collects the restriction rows of every profile the user holds, filtered on
           ' P.Supervisor and today's weekday, and ordered by start time.
           lStrSQL = lStrSQL & " WHERE UP.CodUsuario = $[" & UCase(pUserID) & "]"
           lStrSQL = lStrSQL & " AND UP.CodPerfil = PR.CodPerfil"
           lStrSQL = lStrSQL & " AND UP.CodPerfil = P.Codigo"
           lStrSQL = lStrSQL & " AND P.Supervisor <> %0"
           lStrSQL = lStrSQL & " AND PR.DiaSemana = %" & lShtDiaSemana
           lStrSQL = lStrSQL & " ORDER BY PR.InicioRestricao ASC"

           If oSQL.CR_Traduz(lStrSQL, False) Then
               lRst = HSIS.BDConexao.Execute(oSQL.CR_SQLGerado)
           Else
               Call oErr.CR_ExibeErros(1019, oSQL.CR_MsgErro & vbNewLine & oSQL.CR_SQLGerado, 16, "Login: VerificaRestriçãoHorário", 0)
               GoTo SAI
           End If

           ' No restriction rows for today means the user is not restricted and the result stays
           ' False.
           If lRst.EOF Then GoTo SAI

           Do While Not lRst.EOF
               ' The comparison is textual, so InicioRestricao and FimRestricao must use the same
               ' four-digit HHMM form. Being inside any window returns True at once.
               If (lStrHora >= lRst.Fields("InicioRestricao").Value) And (lStrHora <= lRst.Fields("FimRestricao").Value) Then
                   CR_f77VerificaRestrHorario = True
                   GoTo SAI
               Else
                   ' For a window that has not started, the loop below advances a copy of the
                   ' clock one minute at a time to measure how soon the window starts.
                   If lStrHora < lRst.Fields("InicioRestricao").Value Then
                       n = 0
                       lStrHoraAtual = lStrHora
                       'Aviso em primeiro
                       Do While lStrHora < lRst.Fields("InicioRestricao").Value
                           ' Example: now 1357, start 1400. The steps give 1358, 1359 and 1400
                           ' (minute 60 rolls into the hour), so the loop ends with n = 3 and a "3
                           ' Minutos" warning follows.
                           lShtHoraRest = Val(VB.Left(lStrHora, 2))
                           lShtMinutoRest = Val(VB.Mid(lStrHora, 3, 2))
                           lShtMinutoRest = lShtMinutoRest + 1
                           If lShtMinutoRest = 60 Then
                               lShtHoraRest = lShtHoraRest + 1
                               lShtMinutoRest = 0
                           End If
                           n = n + 1
                           ' Reaching six steps means the start is more than five minutes away.
                           ' Leaving here with n = 6 suppresses the warning.
                           If n >= 6 Then Exit Do
                           lStrHora = VB.Right("0" & CStr(lShtHoraRest), 2) & VB.Right("0" & CStr(lShtMinutoRest), 2)
                       Loop
                       ' lStrHora is restored so the remaining rows are tested against the real
                       ' current time, not the advanced copy.
                       lStrHora = lStrHoraAtual
                       ' n is at least 1 here, because the loop body always runs once when
                       ' lStrHora precedes the start.
                       If n <= 5 Then
                           'Está entre 1 e 5 min. de ser bloqueado
                           If pProcGeracaoAtivo = 0 Then
                               '07/07/2014 13:35
                               If n = 1 Then
                                   ' Warnings appear only when pProcGeracaoAtivo is 0; the flag
                                   ' never affects the True result for a time inside a window.
                                   Call oErr.CR_Msg(852, 64, "Aviso  (" & n & " Minuto)")
                               Else
                                   Call oErr.CR_Msg(852, 64, "Aviso  (" & n & " Minutos)")
                               End If
                           End If
                       End If
                   End If
               End If
               ' A window that has already ended falls through both tests and has no effect.
               lRst.MoveNext()
           Loop

SAI:
           If Not lRst Is Nothing Then lRst.Close()
           lRst = Nothing

           Exit Function
Trap:
           ' An error is shown and returns False, so it does not mark the user as restricted.
           Call oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Login: VerificaRestriçãoHorário", 0)
           CR_f77VerificaRestrHorario = False
           Resume SAI

       End Function

       Public Function CR_f77VerifPreExistChapeira(ByVal pChapeira As String, ByVal pCodPessoa As Integer, ByRef pEmp As String, ByRef pNroFilial As Short, ByRef pTipoPessoa As String, ByRef pMatricula As Integer) As Boolean

           Dim lStrSQL As String = ""
           Dim lRst As ADODB.Recordset

           On Error GoTo Trap
           ' The ByRef outputs are cleared first, so callers see empty values when no conflict is
           ' found or an error occurs.
           pEmp = ""
           pNroFilial = 0
           pTipoPessoa = ""
           pMatricula = 0

           CR_f77VerifPreExistChapeira = False

           ' Looks for a different person (mteCodPessoa <> pCodPessoa) with the same trimmed
           ' chapeira number whose mteUltSituacao is not '3'. Excluding pCodPessoa keeps the
           ' person being edited from matching themselves.
           lStrSQL = "SELECT mteCodEmpresa, mteNroFilial, mteNroMatrExterno, pestipopessoa, mteCodPessoa"
           lStrSQL = lStrSQL & " FROM PESSOA_FIS_FUNC, MATRICULA_EXTERNA, PESSOA_PESS"
           lStrSQL = lStrSQL & " WHERE mteCodPessoa = pesCodPessoa"
           lStrSQL = lStrSQL & " AND pesCodPessoa = pffCodPessoa"
           lStrSQL = lStrSQL & " AND pffNroChapeira = '" & Replace(Trim(pChapeira), "'", "''") & "'"
           lStrSQL = lStrSQL & " AND mteCodPessoa <> " & pCodPessoa
           lStrSQL = lStrSQL & " AND mteUltSituacao<>'3'"

           lRst = HSIS.BDConexao.Execute(lStrSQL)

           If lRst.EOF Then
               CR_f77VerifPreExistChapeira = False
           Else
               ' Only the first matching row fills the outputs; other conflicting people are not
               ' reported.
               CR_f77VerifPreExistChapeira = True
               pEmp = lRst.Fields("mteCodEmpresa").Value
               pNroFilial = lRst.Fields("mteNroFilial").Value
               pTipoPessoa = lRst.Fields("pesTipoPessoa").Value
               pMatricula = lRst.Fields("mteNroMatrExterno").Value
           End If

SAI:
           If Not lRst Is Nothing Then lRst.Close()
           lRst = Nothing

           Exit Function
Trap:
           CR_f77VerifPreExistChapeira = False
           ' The result is set to False before the error is handled, so a failure reports no
           ' conflict.
           Call oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Verifica pré-existência Chapeira")
           Resume SAI

       End Function

       Public Function CR_f77VerifPreExistMatrESocial(ByVal pCodEmpresa As String, ByVal pMatrESocial As Integer, ByVal pCodPessoa As Integer, ByRef pEmp As String, ByRef pNroFilial As Short, ByRef pTipoPessoa As String, ByRef pMatricula As Integer) As Boolean

           Dim lStrSQL As String = ""
           Dim lRst As ADODB.Recordset

           On Error GoTo Trap
           pEmp = ""
           pNroFilial = 0
           pTipoPessoa = ""
           pMatricula = 0

           CR_f77VerifPreExistMatrESocial = False

           ' Same conflict search as the chapeira check, but scoped to pCodEmpresa and matching
           ' the numeric pffESMatrESocial. Unlike that check, it applies no mteUltSituacao filter.
           lStrSQL = "SELECT mteCodEmpresa, mteNroFilial, mteNroMatrExterno, pestipopessoa, mteCodPessoa"
           lStrSQL = lStrSQL & " FROM PESSOA_FIS_FUNC, MATRICULA_EXTERNA, PESSOA_PESS"
           lStrSQL = lStrSQL & " WHERE mteCodPessoa = pesCodPessoa"
           lStrSQL = lStrSQL & " AND pesCodPessoa = pffCodPessoa"
           lStrSQL = lStrSQL & " AND mteCodEmpresa = '" & Replace(pCodEmpresa, "'", "''") & "'"
           lStrSQL = lStrSQL & " AND pffESMatrESocial = " & pMatrESocial

           lStrSQL = lStrSQL & " AND mteCodPessoa <> " & pCodPessoa

           lRst = HSIS.BDConexao.Execute(lStrSQL)

           If lRst.EOF Then
               CR_f77VerifPreExistMatrESocial = False
           Else
               ' The outputs describe the first conflicting person found.
               CR_f77VerifPreExistMatrESocial = True
               pEmp = lRst.Fields("mteCodEmpresa").Value
               pNroFilial = lRst.Fields("mteNroFilial").Value
               pTipoPessoa = lRst.Fields("pesTipoPessoa").Value
               pMatricula = lRst.Fields("mteNroMatrExterno").Value
           End If

SAI:
           If Not lRst Is Nothing Then lRst.Close()
           lRst = Nothing

           Exit Function
Trap:
           CR_f77VerifPreExistMatrESocial = False
           Call oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Verifica pré-existência Matr. eSocial")
           Resume SAI

       End Function

       Public Function CR_f77VerifPreExistMatrESocialTx(ByVal pCodEmpresa As String, ByVal pMatrESocial As String, ByVal pCodPessoa As Integer, ByRef pEmp As String, ByRef pNroFilial As Short, ByRef pTipoPessoa As String, ByRef pMatricula As Integer) As Boolean

           Dim lStrSQL As String = ""
           Dim lRst As ADODB.Recordset
           Dim lEmp As String

           On Error GoTo Trap
           ' The incoming pEmp value is saved in lEmp before pEmp is cleared as an output. It is
           ' later compared with NroCPF to exclude matching preliminary records.
           lEmp = pEmp
           pEmp = ""
           pNroFilial = 0
           pTipoPessoa = ""
           pMatricula = 0

           CR_f77VerifPreExistMatrESocialTx = False

           lStrSQL = "SELECT mteCodEmpresa, mteNroFilial, mteNroMatrExterno, pestipopessoa, mteCodPessoa"
           lStrSQL = lStrSQL & " FROM PESSOA_FIS_FUNC, MATRICULA_EXTERNA, PESSOA_PESS"
           lStrSQL = lStrSQL & " WHERE mteCodPessoa = pesCodPessoa"
           lStrSQL = lStrSQL & " AND pesCodPessoa = pffCodPessoa"
           lStrSQL = lStrSQL & " AND mteCodEmpresa = '" & Replace(pCodEmpresa, "'", "''") & "'"
           ' Matches the text column pffESMatrESocialTx, the string counterpart of
           ' CR_f77VerifPreExistMatrESocial.
           lStrSQL = lStrSQL & " AND pffESMatrESocialTx = '" & Replace(pMatrESocial, "'", "''") & "'"

           lStrSQL = lStrSQL & " AND mteCodPessoa <> " & pCodPessoa

           lRst = HSIS.BDConexao.Execute(lStrSQL)

           If lRst.EOF Then
               CR_f77VerifPreExistMatrESocialTx = False
           Else
               CR_f77VerifPreExistMatrESocialTx = True
               pEmp = lRst.Fields("mteCodEmpresa").Value
               pNroFilial = lRst.Fields("mteNroFilial").Value
               pTipoPessoa = lRst.Fields("pesTipoPessoa").Value
               pMatricula = lRst.Fields("mteNroMatrExterno").Value
               ' A hit in the employee tables skips the preliminary-registration lookup entirely.
               GoTo SAI
           End If

           '----16/07/2016 - 18:25 - Caso não encontre na pessoa_fis_func, verifica no registro preliminar ----
           If oModObj.CR_fGetExisteTabela("ESO_REG_PRELIMINAR", "matriculaESocial") = True Then
               ' Runs only when CR_fGetExisteTabela reports ESO_REG_PRELIMINAR with a
               ' matriculaESocial column. It searches that table for the same company and
               ' registration text, skipping rows whose NroCPF equals lEmp.
               lStrSQL = "SELECT * FROM ESO_REG_PRELIMINAR"
               lStrSQL = lStrSQL & " WHERE CodEmpresa = '" & Replace(pCodEmpresa, "'", "''") & "'"
               lStrSQL = lStrSQL & " AND matriculaESocial = '" & Replace(pMatrESocial, "'", "''") & "'"
               lStrSQL = lStrSQL & " AND NroCPF <> '" & Replace(lEmp, "'", "''") & "'"

               ' The employee-table recordset is closed before lRst is reassigned.
               lRst.Close()
               lRst = Nothing
               lRst = HSIS.BDConexao.Execute(lStrSQL)

               If lRst.EOF Then
                   CR_f77VerifPreExistMatrESocialTx = False
               Else
                   CR_f77VerifPreExistMatrESocialTx = True
                   pEmp = lRst.Fields("CodEmpresa").Value
                   pNroFilial = lRst.Fields("NroFilial").Value
                   ' The fixed label in pTipoPessoa tells callers the conflict came from a
                   ' preliminary record; pMatricula then carries that record's Codigo.
                   pTipoPessoa = "Registro Preliminar"
                   pMatricula = lRst.Fields("Codigo").Value
               End If
           End If
SAI:
           If Not lRst Is Nothing Then lRst.Close()
           lRst = Nothing

           Exit Function
Trap:
           ' Errors report no conflict, and the outputs keep whatever had been assigned before the
           ' failure.
           CR_f77VerifPreExistMatrESocialTx = False
           Call oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Verifica pré-existência Matr. eSocial")
           Resume SAI

       End Function

       Public Function CR_f77VerifTransfEntrada(ByVal pCodEmpresa As String, ByVal pCodPessoa As Integer) As Short

           Dim lStrSQL As String = ""
           Dim lRst As ADODB.Recordset
           Dim lShtRetorno As Short

           On Error GoTo Trap
           ' 10/08/2009
           ' Verifica se existe movimentação de Entrada ou Transferência (Efetivada) no Histórico de 
           ' Movimentação. Retorna 1-não efetivada / 2-efetivada Transf / 3 - Efetivada Entrada
           ' --------------------------------------------------------------------------------------------------

           lStrSQL = "SELECT * FROM HIST_MOVIMENTACAO WHERE hmvCodPessoa = " & pCodPessoa
           ' Only the four movement types CE, FE, IE and TE are considered, for this person and
           ' company.
           lStrSQL = lStrSQL & " AND hmvCodEmpresa ='" & Replace(pCodEmpresa, "'", "''") & "'"
           lStrSQL = lStrSQL & " AND (hmvTipoMovimentacao ='CE' OR hmvTipoMovimentacao ='FE'"
           lStrSQL = lStrSQL & " Or hmvTipoMovimentacao ='IE' OR hmvTipoMovimentacao ='TE')"
           ' Newest first, so only the latest of those movements decides the result.
           lStrSQL = lStrSQL & " ORDER BY hmvDataMovimentacao DESC"
           lRst = HSIS.BDConexao.Execute(lStrSQL)

           If lRst.EOF Then
               'Não encontrou movimentação efetiva. Retorna 1
               CR_f77VerifTransfEntrada = 1
           Else
               ' Example: latest row TE gives 2; latest IE, FE or CE gives 3; no row gives 1.
               If lRst.Fields("hmvTipoMovimentacao").Value = "TE" Then
                   'Encontrou transferência efetivada. Retorna 2
                   CR_f77VerifTransfEntrada = 2
               Else
                   If lRst.Fields("hmvTipoMovimentacao").Value = "IE" Or lRst.Fields("hmvTipoMovimentacao").Value = "FE" Or lRst.Fields("hmvTipoMovimentacao").Value = "CE" Then
                       'Encontrou entrada efetivada. Retorna 3
                       CR_f77VerifTransfEntrada = 3
                   Else
                       'Não encontrou movimentação efetiva. Retorna 1
                       CR_f77VerifTransfEntrada = 1
                   End If
               End If
           End If

SAI:
           If Not lRst Is Nothing Then lRst.Close()
           lRst = Nothing
           lStrSQL = ""

           Exit Function
Trap:
           ' The code returned by CR_TrataErros picks the recovery: 4 retries the failing
           ' statement, 5 continues after it, and any other value ends with -1.
           lShtRetorno = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Verif.TransferênciaEntrada")
           Select Case lShtRetorno
               Case 4
                   Resume
               Case 5
                   Resume Next
           End Select
           CR_f77VerifTransfEntrada = -1
           Resume SAI
       End Function

   End Class
