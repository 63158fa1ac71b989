' Reads single values from the database for branch, person, payroll-type and GPS-code lookups, and
' evaluates the OIT holiday rules. Every function follows the same pattern. It sets a default
' result, builds SQL by concatenation with single quotes in text parameters doubled, runs it
' through HSIS.BDConexao.Execute and overwrites the default from the first row, or from every row
' where it loops. Control then falls through to SAIDA, which closes and releases the recordsets.
' Error handlers reset the result, some report through oErr.CR_TrataErros, and all resume at SAIDA
' so cleanup still runs. No state is kept between calls beyond the shared HSIS connection and the
' oLib, oErr and oModObj helpers.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports VBLibrary.VB6Methods
Imports VBLibrary.VB6VariantMethods

Partial Friend Class o77CRLib

    ''' <summary>
    ''' Returns evlEstoque for one company, line and branch. The result is 0 when no row matches or
    ''' the query fails.
    ''' </summary>
    Public Function CR_fGetEstqVlTrans(pCodEmpresa As String, pCodLinha As String, pNroFilial As Short) As Double
        Dim v_sSQL As String
        Dim r_Consulta As ADODB.Recordset
        v_sSQL = ""
        On Error GoTo ERRO_DB
        ' The 0 default is what the caller gets when no row is found, because the assignment below
        ' only runs on a non-empty recordset.
        CR_fGetEstqVlTrans = 0.0#

        v_sSQL = "SELECT * FROM ESTQ_VALE_TRANSP WHERE evlCodLinha = '" & Replace(pCodLinha, "'", "''") & "'"
        v_sSQL = v_sSQL & " AND  evlCodEmpresa = '" & Replace(pCodEmpresa, "'", "''") & "'"
        v_sSQL = v_sSQL & " AND evlNroFilial = " & pNroFilial
        r_Consulta = HSIS.BDConexao.Execute(v_sSQL)
        If Not r_Consulta.EOF Then
            ' Prefixing 0 with & turns the field into text before CR_fFormataValor sees it, so a
            ' null stock arrives as "0" instead of raising.
            CR_fGetEstqVlTrans = oLib.CR_fFormataValor(0 & r_Consulta.Fields("evlEstoque").Value)
        End If
SAIDA:
        'UPGRADE_NOTE: Object r_Consulta may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        If Not r_Consulta Is Nothing Then r_Consulta.Close()
        r_Consulta = Nothing
        v_sSQL = ""
        Exit Function
ERRO_DB:
        ' The message carries branch and line so the report identifies which lookup failed. The
        ' result is forced back to 0 before cleanup.
        Call oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Busca Estoque - Filial: " & pNroFilial & " Linha: " & pCodLinha)
        CR_fGetEstqVlTrans = 0.0#
        Resume SAIDA
    End Function
    ''' <summary>
    ''' Returns the person's branch number, or -1 when the person is not found. A null pesNroFilial
    ''' makes CShort raise, which lands in ERRO_DB and also yields -1 without any report.
    ''' </summary>
    Public Function CR_fGetFilialPessoa(pCodPessoa As Integer) As Short
        Dim v_sSQL As String
        Dim r_Consulta As ADODB.Recordset
        v_sSQL = ""
        On Error GoTo ERRO_DB
        CR_fGetFilialPessoa = -1

        v_sSQL = "SELECT pesNroFilial FROM PESSOA_PESS "
        v_sSQL = v_sSQL & " WHERE pesCodPessoa = " & pCodPessoa
        r_Consulta = HSIS.BDConexao.Execute(v_sSQL)
        If Not r_Consulta.EOF Then
            CR_fGetFilialPessoa = CShort(r_Consulta.Fields("pesNroFilial").Value)
        End If
SAIDA:
        'UPGRADE_NOTE: Object r_Consulta may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        If Not r_Consulta Is Nothing Then r_Consulta.Close()
        r_Consulta = Nothing
        Exit Function
ERRO_DB:
        CR_fGetFilialPessoa = -1
        Resume SAIDA
    End Function
    ''' <summary>
    ''' Returns True only when the person's external-registration row passes the date rule of
    ''' parameter 14 and matches a person type from parameter 16. It must also match a
    ''' company-branch pair from parameter 17. Parameter 15 is not needed for True, but when it is
    ''' valid (1 or 2) it is written to pTpRetornoFer, even if the function later returns False.
    ''' </summary>
    Public Function CR_f77RegraOIT(pCodPessoa As Integer, ByRef pTpRetornoFer As Short) As Boolean
        Dim v_sSQL As String
        Dim r_Consulta As ADODB.Recordset
        Dim r_ConsultaFerias As ADODB.Recordset
        Dim v_bAchouMateria As Boolean
        Dim v_bAchouTpPes As Boolean
        Dim v_bAchouEmpFil As Boolean

        v_sSQL = ""
        On Error GoTo Erro
        CR_f77RegraOIT = False

        v_bAchouMateria = False
        v_bAchouTpPes = False
        v_bAchouEmpFil = False

        ' The three-table join keeps only people that have a row in all of MATRICULA_EXTERNA,
        ' PESSOA_PESS and PESSOA_FUNC. Only the first joined row is used below.
        v_sSQL = "SELECT mteCodEmpresa, mteNroFilial, mteCodPessoa, pestipopessoa, pfuDtInicioContrato"
        v_sSQL = v_sSQL + " FROM MATRICULA_EXTERNA, PESSOA_PESS, PESSOA_FUNC"
        v_sSQL = v_sSQL + " WHERE mteCodPessoa = pesCodPessoa"
        v_sSQL = v_sSQL + " AND pesCodPessoa = pfuCodPessoa"
        v_sSQL = v_sSQL & " AND mteCodPessoa = " & pCodPessoa
        r_Consulta = HSIS.BDConexao.Execute(v_sSQL)

        If r_Consulta.EOF Then
            GoTo SAIDA
        End If

        v_sSQL = "SELECT * FROM PARAMETRO_FERIAS"
        ' Ordering by parameter number means 14 and 15 are checked before 16 and 17. A bad 14 or
        ' 15 row ends the whole evaluation through GoTo SAIDA with False.
        v_sSQL = v_sSQL + " WHERE (pfrNroParametro= 14  Or pfrNroParametro= 15 Or pfrNroParametro= 16 Or pfrNroParametro= 17)"
        v_sSQL = v_sSQL + " ORDER BY pfrNroParametro ASC, pfrNroOcorPar ASC"
        r_ConsultaFerias = HSIS.BDConexao.Execute(v_sSQL)

        If r_ConsultaFerias.EOF Then
            GoTo SAIDA
        End If

        Do While Not r_ConsultaFerias.EOF
            Select Case r_ConsultaFerias.Fields("pfrNroParametro").Value
                Case 14
                    ' A null, non-date or too-late parameter 14 aborts the loop. If no row for 14
                    ' exists at all, v_bAchouMateria stays False and the result is False.
                    If IsDBNull(r_ConsultaFerias.Fields("pfrValor").Value) Then
                        GoTo SAIDA
                    Else
                        If Not IsDate6(r_ConsultaFerias.Fields("pfrValor").Value) Then
                            GoTo SAIDA
                        Else
                            Dim pDtAdmissao As Date = CDate6(r_ConsultaFerias.Fields("pfrValor").Value)
                            ' DateDiff counts days from the parameter date to the contract start.
                            ' A contract that starts 5 days after the parameter date gives 5 and
                            ' fails, while the same day gives 0 and passes.
                            If DateDiff6("d", pDtAdmissao, r_Consulta.Fields("pfuDtInicioContrato").Value) > 0 Then
                                GoTo SAIDA
                            Else
                                v_bAchouMateria = True
                            End If
                        End If
                    End If
                Case 15
                    If IsDBNull(r_ConsultaFerias.Fields("pfrValor").Value) Then
                        GoTo SAIDA
                    Else
                        If Not IsNumeric6(r_ConsultaFerias.Fields("pfrValor").Value) Then
                            GoTo SAIDA
                        Else
                            ' Only the values 1 and 2 are accepted; any other number aborts with
                            ' False.
                            If r_ConsultaFerias.Fields("pfrValor").Value <> 1 And r_ConsultaFerias.Fields("pfrValor").Value <> 2 Then
                                GoTo SAIDA
                            Else
                                pTpRetornoFer = CShort(r_ConsultaFerias.Fields("pfrValor").Value)
                            End If
                        End If
                    End If
                Case 16
                    If Not IsDBNull(r_ConsultaFerias.Fields("pfrValor").Value) Then
                        ' Several parameter-16 rows may exist; any one equal to pesTipoPessoa
                        ' after trimming sets the flag.
                        If Trim(r_ConsultaFerias.Fields("pfrValor").Value) = r_Consulta.Fields("pesTipoPessoa").Value Then
                            v_bAchouTpPes = True
                        End If
                    End If
                Case 17
                    If Not IsDBNull(r_ConsultaFerias.Fields("pfrValor").Value) Then
                        ' The value is split at its first hyphen. The trimmed left part must equal
                        ' mteCodEmpresa and Val of the right part must equal mteNroFilial, so "01
                        ' - 3" matches company "01" and branch 3. Without a hyphen, Left receives
                        ' -1 and raises, which sends control to Erro.
                        If Trim(Left(r_ConsultaFerias.Fields("pfrValor").Value, InStr(r_ConsultaFerias.Fields("pfrValor").Value, "-") - 1)) = r_Consulta.Fields("mteCodEmpresa").Value _
                        And Val(Mid(r_ConsultaFerias.Fields("pfrValor").Value, InStr(r_ConsultaFerias.Fields("pfrValor").Value, "-") + 1)) = r_Consulta.Fields("mteNroFilial").Value Then
                            v_bAchouEmpFil = True
                        End If
                    End If
            End Select
            r_ConsultaFerias.MoveNext()
        Loop

        ' All three flags are required, so a missing row for any of parameters 14, 16 or 17 leaves
        ' the result False.
        If v_bAchouMateria And v_bAchouTpPes And v_bAchouEmpFil Then
            CR_f77RegraOIT = True
        End If

SAIDA:
        'UPGRADE_NOTE: Object r_Consulta may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        If Not r_Consulta Is Nothing Then r_Consulta.Close()
        r_Consulta = Nothing
        'UPGRADE_NOTE: Object r_ConsultaFerias may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        If Not r_ConsultaFerias Is Nothing Then r_ConsultaFerias.Close()
        r_ConsultaFerias = Nothing
        Exit Function
Erro:
        CR_f77RegraOIT = False
        Call oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Verifica Regra OIT")
        Resume SAIDA
        Resume
    End Function
    ''' <summary>
    ''' Counts non-working days of type 2 between two dates, both ends included. It adds
    ''' branch-calendar days that oModObj.CR_f77VerificaFeriado does not flag to the
    ''' schedule-calendar days of pCodHorario. The total goes to pNroFeriados and the function
    ''' returns True. On error, pNroFeriados keeps the caller's value and the function returns
    ''' False.
    ''' </summary>
    Public Function CR_f77RegraOITFeriados(pCodEmp As String, pNroFilial As Short, pDtInicio As Date, pDtFinal As Date, pCodHorario As String, pCodPessoa As Integer, ByRef pNroFeriados As Short) As Boolean
        Dim v_sSQL As String
        Dim r_Consulta As ADODB.Recordset
        Dim r_ConsultaFeriado As ADODB.Recordset

        v_sSQL = ""
        On Error GoTo Erro
        CR_f77RegraOITFeriados = False
        Dim pCont As Short = 0

        v_sSQL = "SELECT * from FILIAL_CALENDARIO"
        v_sSQL = v_sSQL & " WHERE CodEmpresa = '" & Replace(pCodEmp, "'", "''") & "'"
        v_sSQL = v_sSQL & " and NroFilial = " & pNroFilial
        ' CR_FormatData renders the date in the literal syntax of the database type in
        ' HSIS.BDClasse, so the same query text works on each supported server.
        v_sSQL = v_sSQL & " AND Dia BETWEEN " & oLib.CR_FormatData(CStr(pDtInicio), HSIS.BDClasse)
        v_sSQL = v_sSQL & " AND " & oLib.CR_FormatData(CStr(pDtFinal), HSIS.BDClasse)
        v_sSQL = v_sSQL & " AND TipoOcorrencia = 2"
        r_Consulta = HSIS.BDConexao.Execute(v_sSQL)

        If Not r_Consulta.EOF Then
            Do While Not r_Consulta.EOF
                ' A branch holiday is counted only when CR_f77VerificaFeriado returns False for
                ' P_EmpHorar, that day and the person. Days it returns True for are left out of
                ' the total.
                If Not oModObj.CR_f77VerificaFeriado(P_EmpHorar, CStr(r_Consulta.Fields("Dia").Value), pCodPessoa) Then
                    pCont = pCont + 1
                End If
                r_Consulta.MoveNext()
                ' DoEvents6 lets pending window messages run while a long date range is walked.
                DoEvents6()
            Loop
        End If

        ' The schedule calendar is reached through EMPRESA_DESCRITOR, which maps the company to
        ' the company code under which its schedules are stored (dcrCodEmpHorar).
        v_sSQL = "SELECT Count(HC.Dia) AS Soma FROM RGL_HORARIO_CALENDARIO HC,RGL_HORARIO H,EMPRESA_DESCRITOR"
        v_sSQL = v_sSQL & " WHERE HC.CodEmpresa=H.CodEmpresa"
        v_sSQL = v_sSQL & " AND HC.CodGrupo=H.CodGrupo"
        v_sSQL = v_sSQL & " AND HC.CodEmpresa=dcrCodEmpHorar"
        v_sSQL = v_sSQL & " AND dcrCodEmpresa='" & Replace(pCodEmp, "'", "''") & "'"
        v_sSQL = v_sSQL & " AND H.CodHorario='" & Replace(pCodHorario, "'", "''") & "'"
        v_sSQL = v_sSQL & " AND HC.Dia BETWEEN " & oLib.CR_FormatData(CStr(pDtInicio), HSIS.BDClasse)
        v_sSQL = v_sSQL & " AND " & oLib.CR_FormatData(CStr(pDtFinal), HSIS.BDClasse)
        v_sSQL = v_sSQL & " AND HC.TipoOcorrencia=2"
        ' The first recordset is closed before the variable is reused, since SAIDA only closes
        ' whatever r_Consulta holds at the end.
        r_Consulta.Close()
        r_Consulta = Nothing
        r_Consulta = HSIS.BDConexao.Execute(v_sSQL)

        If Not r_Consulta.EOF Then
            If Not IsDBNull(r_Consulta.Fields("soma").Value) Then
                ' Example: 2 branch holidays not flagged plus Soma 3 gives pNroFeriados 5. A null
                ' count, as some servers return on no match, adds nothing.
                pCont = pCont + r_Consulta.Fields("soma").Value
            End If
        End If

        pNroFeriados = pCont

        CR_f77RegraOITFeriados = True
SAIDA:
        'UPGRADE_NOTE: Object r_Consulta may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        If Not r_Consulta Is Nothing Then r_Consulta.Close()
        r_Consulta = Nothing
        'UPGRADE_NOTE: Object r_ConsultaFeriado may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        If Not r_ConsultaFeriado Is Nothing Then r_ConsultaFeriado.Close()
        r_ConsultaFeriado = Nothing

        Exit Function
Erro:
        CR_f77RegraOITFeriados = False
        Call oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Retorno Regra OIT")
        Resume SAIDA
    End Function
    ''' <summary>
    ''' Decides whether pData is a non-working day for the given schedule. The check applies only to
    ''' person types whose tppESTpRegimeTrab is 1; any other type, a null regime or an unknown type
    ''' returns False. The branch calendar is tried first, then the schedule calendar.
    ''' </summary>
    Public Function CR_f77VerifDiaNaoTrab(pCodEmp As String, pNroFilial As Short, pData As Date, pCodHorario As String, pCodPessoa As Integer, pCodTpPes As String) As Boolean
        Dim v_sSQL As String
        Dim r_Consulta As ADODB.Recordset
        Dim pCont As Short = 0

        v_sSQL = ""
        On Error GoTo Erro
        CR_f77VerifDiaNaoTrab = False

        v_sSQL = "SELECT * FROM TIPO_PESSOA "
        v_sSQL = v_sSQL + " WHERE tppCodTipoPessoa = '" & Replace(pCodTpPes, "'", "''") & "'"
        r_Consulta = HSIS.BDConexao.Execute(v_sSQL)
        If r_Consulta.EOF Then
            GoTo SAIDA
        End If

        ' A null regime is tested separately because comparing DBNull with 1 below would raise.
        If IsDBNull(r_Consulta.Fields("tppESTpRegimeTrab").Value) Then
            GoTo SAIDA
        End If

        If r_Consulta.Fields("tppESTpRegimeTrab").Value <> 1 Then
            GoTo SAIDA
        End If

        v_sSQL = "SELECT * FROM FILIAL_CALENDARIO"
        v_sSQL = v_sSQL & " WHERE CodEmpresa = '" & Replace(pCodEmp, "'", "''") & "'"
        v_sSQL = v_sSQL & " AND NroFilial = " & pNroFilial
        v_sSQL = v_sSQL & " AND Dia = " & oLib.CR_FormatData(CStr(pData), HSIS.BDClasse)
        v_sSQL = v_sSQL & " AND (TipoOcorrencia = 2)"

        r_Consulta.Close()
        r_Consulta = Nothing
        ' pCont = 1 marks that the branch-calendar query is running. If it fails, Erro resumes at
        ' NEXT_FLAG and the schedule calendar is still checked instead of the error being
        ' reported.
        pCont = 1
        r_Consulta = HSIS.BDConexao.Execute(v_sSQL)
        If Not r_Consulta.EOF Then
            CR_f77VerifDiaNaoTrab = True
            GoTo SAIDA
        End If
NEXT_FLAG:
        ' Clearing the flag means an error in the schedule-calendar query is reported and returns
        ' False instead of looping back to NEXT_FLAG.
        pCont = 0

        v_sSQL = "SELECT HC.Dia FROM RGL_HORARIO_CALENDARIO HC,RGL_HORARIO H,EMPRESA_DESCRITOR"
        v_sSQL = v_sSQL & " WHERE HC.CodEmpresa=H.CodEmpresa"
        v_sSQL = v_sSQL & " AND HC.CodGrupo=H.CodGrupo"
        v_sSQL = v_sSQL & " AND HC.CodEmpresa=dcrCodEmpHorar"
        v_sSQL = v_sSQL & " AND dcrCodEmpresa='" & Replace(pCodEmp, "'", "''") & "'"
        v_sSQL = v_sSQL & " AND H.CodHorario='" & Replace(pCodHorario, "'", "''") & "'"
        v_sSQL = v_sSQL & " AND HC.Dia = " & oLib.CR_FormatData(CStr(pData), HSIS.BDClasse)
        ' Unlike the branch calendar, the schedule calendar counts both occurrence types 1 and 2
        ' as non-working.
        v_sSQL = v_sSQL & " AND (HC.TipoOcorrencia=1 OR HC.TipoOcorrencia=2)"
        ' The Nothing check is needed on the NEXT_FLAG path, where a failed Execute left
        ' r_Consulta set to Nothing.
        If Not r_Consulta Is Nothing Then r_Consulta.Close()
        r_Consulta = Nothing
        r_Consulta = HSIS.BDConexao.Execute(v_sSQL)
        If Not r_Consulta.EOF Then
            CR_f77VerifDiaNaoTrab = True
        End If

SAIDA:
        'UPGRADE_NOTE: Object r_Consulta may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        If Not r_Consulta Is Nothing Then r_Consulta.Close()
        r_Consulta = Nothing
        Exit Function
Erro:
        If pCont = 1 Then
            Resume NEXT_FLAG
        End If
        CR_f77VerifDiaNaoTrab = False
        Call oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Verifica Dia Nao Trabalhado")
        Resume SAIDA
    End Function
    ''' <summary>
    ''' Returns the state of a branch given as "company-branch" text. For example, "01-3" queries
    ''' filCodEmpresa '01' and filNroFilial 3. When no row matches the result is never assigned and
    ''' keeps the String default, Nothing. Any error, including text without a hyphen, returns "".
    ''' </summary>
    Public Function CR_fGetUFfilial(pEmpFilial As String) As String
        Dim v_sSQL As String
        Dim r_Consulta As ADODB.Recordset

        v_sSQL = ""
        On Error GoTo Erro

        v_sSQL = "SELECT filEndEstado FROM FILIAL "
        v_sSQL = v_sSQL + " WHERE filCodEmpresa = '" & Replace(Trim(Left(pEmpFilial, InStr(pEmpFilial, "-") - 1)), "'", "''") & "'"
        v_sSQL = v_sSQL & " AND filNroFilial = " & Val(Mid(pEmpFilial, InStr(pEmpFilial, "-") + 1))

        r_Consulta = HSIS.BDConexao.Execute(v_sSQL)

        If Not r_Consulta.EOF Then
            CR_fGetUFfilial = r_Consulta.Fields("filEndEstado").Value
        End If

SAIDA:
        'UPGRADE_NOTE: Object r_Consulta may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        If Not r_Consulta Is Nothing Then r_Consulta.Close()
        r_Consulta = Nothing
        Exit Function
Erro:
        CR_fGetUFfilial = ""
        Resume SAIDA
    End Function
    ''' <summary>
    ''' Returns the declared size of the column at zero-based index pIndexCampo, read from a one-row
    ''' query of the table. An empty table gives 0, as does any error, including a database type not
    ''' listed below, which leaves the SQL empty.
    ''' </summary>
    Public Function CR_fGetSizeCampoSet(pNomeTabela As String, pIndexCampo As Integer) As Short
        Dim v_sSQL As String
        Dim r_Consulta As ADODB.Recordset
        v_sSQL = ""
        On Error GoTo Erro
        CR_fGetSizeCampoSet = 0

        ' Each server family needs its own syntax to limit the result to one row: TOP for SQL
        ' Server, ROWNUM for Oracle, LIMIT for PostgreSQL.
        Select Case HSIS.BDClasse
            Case ADOEnum.ADOClasse.SQLODBC, ADOEnum.ADOClasse.SQLOLEDB, ADOEnum.ADOClasse.ADOSQL
                v_sSQL = "SELECT top 1 * FROM " & pNomeTabela
            Case ADOEnum.ADOClasse.ORAOLEDB
                v_sSQL = "SELECT *  FROM " & pNomeTabela & " where rownum < 2"
            Case ADOEnum.ADOClasse.POSTGRESOLEDB
                v_sSQL = "SELECT  * FROM " & pNomeTabela & " Limit 1"
        End Select

        r_Consulta = HSIS.BDConexao.Execute(v_sSQL)

        If Not r_Consulta.EOF Then
            CR_fGetSizeCampoSet = r_Consulta.Fields(pIndexCampo).DefinedSize
        End If
SAIDA:
        'UPGRADE_NOTE: Object r_Consulta may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        If Not r_Consulta Is Nothing Then r_Consulta.Close()
        r_Consulta = Nothing

        Exit Function

Erro:
        CR_fGetSizeCampoSet = 0
        Resume SAIDA
    End Function
    ''' <summary>
    ''' Finds the GPS code mapped to a company, branch and lotação. One match fills pCodGPS and
    ''' pDenomGPS and returns True. No match returns False with 0 and "". Several matches also
    ''' return True but with the outputs cleared, so the caller can tell "none" from "ambiguous".
    ''' </summary>
    Public Function CR_fGetGPSPessoa(pEmp As String, pNroFilial As Short, pCodLot As String, ByRef pCodGPS As Short, ByRef pDenomGPS As String) As Boolean
        Dim v_iRec As Short
        Dim v_sSQL As String
        Dim r_Consulta As ADODB.Recordset
        v_sSQL = ""
        On Error GoTo ERRO_DB
        CR_fGetGPSPessoa = False
        pCodGPS = 0
        pDenomGPS = ""
        v_sSQL = "SELECT * FROM GPS_MAPA, GPRS"
        v_sSQL = v_sSQL & " WHERE "
        v_sSQL = v_sSQL & " CodEmpresa = '" & Replace(pEmp, "'", "''") & "'"
        v_sSQL = v_sSQL & " AND NroFilial = " & pNroFilial
        v_sSQL = v_sSQL & " AND CodLotacao = '" & Replace(pCodLot, "'", "''") & "'"
        v_sSQL = v_sSQL & " AND CodEmpresa = grpCodEmpresa"
        v_sSQL = v_sSQL & " AND CodGPS = grpCodGRPS"
        r_Consulta = HSIS.BDConexao.Execute(v_sSQL)
        If Not r_Consulta.EOF Then
            v_iRec = 0
            Do While Not r_Consulta.EOF
                v_iRec = v_iRec + 1
                ' The code is concatenated to text and then converted implicitly to Short. A null
                ' code becomes "", which fails conversion and goes to ERRO_DB.
                pCodGPS = "" & r_Consulta.Fields("GrpCodGRPS").Value
                pDenomGPS = "" & r_Consulta.Fields("grpDenominacao").Value
                CR_fGetGPSPessoa = True
                r_Consulta.MoveNext()
            Loop
            ' Example: two mapping rows leave v_iRec at 2, so the code and name of the last row
            ' read are discarded.
            If v_iRec > 1 Then
                pCodGPS = 0
                pDenomGPS = ""
                CR_fGetGPSPessoa = True
            End If
        End If
SAIDA:
        'UPGRADE_NOTE: Object r_Consulta may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        If Not r_Consulta Is Nothing Then r_Consulta.Close()
        r_Consulta = Nothing
        Exit Function
ERRO_DB:
        Call oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Busca GPS da Lotação")
        pCodGPS = 0
        pDenomGPS = ""
        CR_fGetGPSPessoa = False
        Resume SAIDA
    End Function
    ''' <summary>
    ''' Returns True when pCodGPS is among the GPS codes mapped to the lotação and also exists in
    ''' GPRS for the same company.
    ''' </summary>
    Public Function CR_fGetGPSValida(pEmp As String, pNroFilial As Short, pCodLot As String, pCodGPS As Short) As Boolean
        Dim v_sSQL As String
        Dim r_Consulta As ADODB.Recordset
        v_sSQL = ""
        On Error GoTo ERRO_DB
        CR_fGetGPSValida = False
        v_sSQL = "SELECT * FROM GPS_MAPA, GPRS"
        v_sSQL = v_sSQL & " WHERE "
        v_sSQL = v_sSQL & " CodEmpresa = '" & Replace(pEmp, "'", "''") & "'"
        v_sSQL = v_sSQL & " AND NroFilial = " & pNroFilial
        v_sSQL = v_sSQL & " AND CodLotacao = '" & Replace(pCodLot, "'", "''") & "'"
        v_sSQL = v_sSQL & " AND CodGPS = " & pCodGPS
        v_sSQL = v_sSQL & " AND CodEmpresa = grpCodEmpresa"
        v_sSQL = v_sSQL & " AND CodGPS = grpCodGRPS"
        r_Consulta = HSIS.BDConexao.Execute(v_sSQL)
        If Not r_Consulta.EOF Then
            CR_fGetGPSValida = True
        End If
SAIDA:
        'UPGRADE_NOTE: Object r_Consulta may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        If Not r_Consulta Is Nothing Then r_Consulta.Close()
        r_Consulta = Nothing
        Exit Function
ERRO_DB:
        Call oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Valida GPS da Lotação")
        CR_fGetGPSValida = False
        Resume SAIDA
    End Function
    ''' <summary>
    ''' Returns the cahDenominacao of a subject header, or "" when none exists. With On Error Resume
    ''' Next no error leaves the function; a failed statement is skipped and the result keeps
    ''' whatever it held.
    ''' </summary>
    Public Function CR_fGetHdrCarac(pAssunto As String) As String
        Dim v_sSQL As String
        Dim r_Consulta As ADODB.Recordset
        v_sSQL = ""
        On Error Resume Next
        v_sSQL = "SELECT * FROM CARACTERISTICA_HEADER "
        v_sSQL = v_sSQL & " WHERE cahCodAssunto='" & Replace(pAssunto, "'", "''") & "'"
        r_Consulta = HSIS.BDConexao.Execute(v_sSQL)
        If r_Consulta.EOF Then
            CR_fGetHdrCarac = ""
        Else
            CR_fGetHdrCarac = r_Consulta.Fields("cahDenominacao").Value
        End If
        r_Consulta.Close()
        r_Consulta = Nothing
        v_sSQL = ""
SAIDA:
        v_sSQL = ""
    End Function
    ''' <summary>
    ''' Returns the ccuCodPatrAfetacao of a cost centre, or "" when the centre is missing or the
    ''' query fails. The "" &amp; prefix turns a null code into "".
    ''' </summary>
    Public Function CR_fGetjPatrAfetacaoCCusto(pEmp As String, pCodCCusto As String) As String
        Dim v_sSQL As String
        Dim r_Consulta As ADODB.Recordset
        v_sSQL = ""
        On Error GoTo Erro
        v_sSQL = "SELECT * FROM CENTRO_CUSTO "
        v_sSQL = v_sSQL & " WHERE ccuCodEmpresa = '" & Replace(pEmp, "'", "''") & "' "
        v_sSQL = v_sSQL & " AND ccuCodCentroCusto = '" & Replace(pCodCCusto, "'", "''") & "'"
        r_Consulta = HSIS.BDConexao.Execute(v_sSQL)
        If r_Consulta.EOF Then
            CR_fGetjPatrAfetacaoCCusto = ""
        Else
            CR_fGetjPatrAfetacaoCCusto = "" & r_Consulta.Fields("ccuCodPatrAfetacao").Value
        End If
SAIDA:
        'UPGRADE_NOTE: Object r_Consulta may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        If Not r_Consulta Is Nothing Then r_Consulta.Close()
        r_Consulta = Nothing
        Exit Function
Erro:
        CR_fGetjPatrAfetacaoCCusto = ""
        Resume SAIDA
    End Function
    ''' <summary>
    ''' Returns tflImprLiqZero for a company's payroll type as a Short. A missing row or null value
    ''' gives 0. Errors are skipped by On Error Resume Next, so a failed query also leaves 0.
    ''' </summary>
    Public Function CR_fGetLiqZeroFolha(pEmp As String, pTpFol As String) As Short
        Dim v_sSQL As String
        Dim r_Consulta As ADODB.Recordset

        v_sSQL = ""
        On Error Resume Next
        CR_fGetLiqZeroFolha = 0
        v_sSQL = "SELECT * FROM TIPOFOLHA WHERE tflCodEmpresa='" & Replace(pEmp, "'", "''") & "'"
        v_sSQL = v_sSQL + " AND tflCodFolha='" & Replace(pTpFol, "'", "''") & "'"
        r_Consulta = HSIS.BDConexao.Execute(v_sSQL)
        If r_Consulta.EOF Then
            CR_fGetLiqZeroFolha = 0
        Else
            If IsDBNull(r_Consulta.Fields("tflImprLiqZero").Value) Then
                CR_fGetLiqZeroFolha = 0
            Else
                CR_fGetLiqZeroFolha = r_Consulta.Fields("tflImprLiqZero").Value
            End If
        End If
        r_Consulta.Close()
        r_Consulta = Nothing
        v_sSQL = ""

    End Function
End Class
