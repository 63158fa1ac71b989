' Looks up single values for personnel records: salary-history position data and dates,
' work-schedule group columns, salary-table validity, a check of CPF/PIS against exit reasons, and
' display names from several code tables. Each function builds SQL text by concatenation, runs it
' on HSIS.BDConexao and reads only the first row of the ADODB recordset it gets back. When a
' recordset was obtained, the function closes it before returning. Text arguments go into quoted
' literals with single quotes doubled, while numeric arguments are concatenated bare. Most
' functions turn a missing row or a failure into an empty string, False, 0 or a fixed default
' instead of raising.
Partial Friend Class o77CRLib

    ''' <summary>
    ''' Fills the ByRef outputs from the person's latest salary-history row dated on or before
    ''' pDataF. The DESC order puts that row first. The function returns True whenever the query
    ''' ran, even if no row matched, and returns False only on error.
    ''' </summary>
    Function CR_f77GetHistSalPessoa(ByVal pCodPessoa As Integer, ByVal pDataF As String, ByVal pCodEmp As String, ByVal pNroFilial As Short, ByRef pCodcargo As String, ByRef pDenomCargo As String, ByRef pDataAlteracao As String) As Boolean

        Dim sSql As String = ""
        On Error GoTo TrataErro

        CR_f77GetHistSalPessoa = False

        ' Clearing the outputs first means a person with no history up to the date gets empty
        ' strings back while the function still returns True.
        pCodcargo = ""
        pDenomCargo = ""
        pDataAlteracao = ""

        sSql = "SELECT * FROM RGL_HISTORICO_SALARIAL "
        sSql = sSql & " WHERE "
        sSql = sSql & " CodPessoa = " & pCodPessoa
        ' oLib.CR_FormatData formats the date text for HSIS.BDClasse. The comparison is inclusive,
        ' so a change dated exactly pDataF counts.
        sSql = sSql & " AND DataAlteracao <= " & oLib.CR_FormatData(pDataF, HSIS.BDClasse)
        sSql = sSql & " ORDER BY DataAlteracao DESC"

        Dim RecSet As ADODB.Recordset = HSIS.BDConexao.Execute(sSql)
        If Not RecSet.EOF Then

            ' Prefixing an empty string makes a null field come out as empty text instead of
            ' failing the conversion to String.
            pCodcargo = "" & RecSet.Fields("CodCargo").Value
            pDenomCargo = "" & RecSet.Fields("Denominacao").Value
            pDataAlteracao = RecSet.Fields("DataAlteracao").Value

        End If
        CR_f77GetHistSalPessoa = True

ExitPoint:

        If Not RecSet Is Nothing Then
            RecSet.Close()
            RecSet = Nothing
        End If

        Exit Function

TrataErro:

        ' The error is reported through oErr.CR_TrataErros, and the outputs are cleared again so
        ' values filled before the failure are not handed back.
        oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Busca Hist. Sal. Anterior do Colaborador")
        pCodcargo = ""
        pDenomCargo = ""
        pDataAlteracao = ""
        CR_f77GetHistSalPessoa = False
        Resume ExitPoint

    End Function

    ''' <summary>
    ''' Same history lookup as above, narrowed to one company and branch, and it returns only the
    ''' date. With rows dated before, on and after pDataF, the row on pDataF wins. With only later
    ''' rows, pDataAlteracao stays empty and True is still returned.
    ''' </summary>
    Function CR_f77GetDataEntradaCargo(ByVal pCodEmpresa As String, ByVal pNroFilial As Short, ByVal pCodPessoa As Integer, ByVal pDataF As String, ByRef pDataAlteracao As String) As Boolean

        Dim sSql As String = ""
        On Error GoTo TrataErro

        CR_f77GetDataEntradaCargo = False

        pDataAlteracao = ""

        sSql = "SELECT * FROM RGL_HISTORICO_SALARIAL "
        sSql = sSql & " WHERE "
        sSql = sSql & " CodPessoa = " & pCodPessoa
        ' Doubling single quotes keeps the company code inside one SQL string literal.
        sSql = sSql & " AND CodEmpresa ='" & Replace(pCodEmpresa, "'", "''") & "'"
        sSql = sSql & " AND NroFilial =" & pNroFilial
        sSql = sSql & " AND DataAlteracao <= " & oLib.CR_FormatData(pDataF, HSIS.BDClasse)
        sSql = sSql & " ORDER BY DataAlteracao DESC"

        Dim RecSet As ADODB.Recordset = HSIS.BDConexao.Execute(sSql)
        If Not RecSet.EOF Then

            pDataAlteracao = RecSet.Fields("DataAlteracao").Value

        End If
        CR_f77GetDataEntradaCargo = True

ExitPoint:

        If Not RecSet Is Nothing Then
            RecSet.Close()
            RecSet = Nothing
        End If

        Exit Function

TrataErro:

        oErr.CR_TrataErros(Err.Number, Err.Description, 0, "BuscaDataEntradaCargo")
        CR_f77GetDataEntradaCargo = False
        Resume ExitPoint

    End Function

    ''' <summary>
    ''' pTipo picks which column of the matching schedule group is returned as text. The values run
    ''' from 3 (Descricao) to 11 (CHTimeSheet), and, for example, 5 returns CHSemanal. Any other
    ''' pTipo, or no matching group, returns an empty string.
    ''' </summary>
    Function CR_f77GetInformacaoGrupoHorario(ByVal pCodEmpresa As String, ByVal pCodGrupo As String, ByVal pTipo As Short) As String
        On Error GoTo TrataErro
        Dim RecSet As ADODB.Recordset
        Dim sTexto As New System.Text.StringBuilder
        CR_f77GetInformacaoGrupoHorario = ""
        sTexto.Clear()
        sTexto.Append("SELECT * FROM RGL_GRUPO_HORARIO")
        sTexto.Append(" WHERE CodEmpresa = '" & Replace(pCodEmpresa, "'", "''") & "'")
        sTexto.Append(" AND CodGrupo = '" & Replace(pCodGrupo, "'", "''") & "'")
        RecSet = HSIS.BDConexao.Execute(sTexto.ToString)
        If Not RecSet.EOF Then
            Select Case pTipo
                Case 3
                    CR_f77GetInformacaoGrupoHorario = "" & RecSet.Fields("Descricao").Value
                Case 4
                    CR_f77GetInformacaoGrupoHorario = "" & RecSet.Fields("CHMensal").Value
                Case 5
                    CR_f77GetInformacaoGrupoHorario = "" & RecSet.Fields("CHSemanal").Value
                Case 6
                    CR_f77GetInformacaoGrupoHorario = "" & RecSet.Fields("CHDiaria").Value
                Case 7
                    CR_f77GetInformacaoGrupoHorario = "" & RecSet.Fields("DiasValeTransporte").Value
                Case 8
                    CR_f77GetInformacaoGrupoHorario = "" & RecSet.Fields("DiasValeRefeicao").Value
                Case 9
                    CR_f77GetInformacaoGrupoHorario = "" & RecSet.Fields("IndGrpHorPrincipal").Value
                Case 10
                    CR_f77GetInformacaoGrupoHorario = "" & RecSet.Fields("CodGrpHorPrincipal").Value
                Case 11
                    CR_f77GetInformacaoGrupoHorario = "" & RecSet.Fields("CHTimeSheet").Value
            End Select
        End If
TheEnd:
        ' RecSet is Nothing when Execute itself failed, so Close is guarded.
        If Not RecSet Is Nothing Then
            RecSet.Close()
        End If
        RecSet = Nothing
        Exit Function
TrataErro:
        ' On any error the failure is shown through oErr.CR_ExibeErros, the result is reset to
        ' empty and cleanup runs at TheEnd.
        Dim lngReturn As Short = oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Func: CR_f77GetInformacaoGrupoHorario", 0)
        CR_f77GetInformacaoGrupoHorario = ""
        Resume TheEnd
    End Function

    ''' <summary>
    ''' Only existence is tested: the ElegivelFuncConf = 1 filter is in the SQL, so any returned row
    ''' means True.
    ''' </summary>
    Function CR_f77CargoConfianca(ByVal pEmp As String, ByVal pCodcargo As String) As Boolean

        Dim sSql As String
        On Error GoTo TrataErro

        sSql = "SELECT ElegivelFuncConf FROM CES_CARGO WHERE CodEmpresa = '" & Replace(pEmp, "'", "''") & "' "
        sSql = sSql & " AND CodCargo = '" & Replace(pCodcargo, "'", "''") & "'"
        sSql = sSql & " AND ElegivelFuncConf=1"

        Dim RecSet As ADODB.Recordset = HSIS.BDConexao.Execute(sSql)
        If RecSet.EOF Then
            CR_f77CargoConfianca = False
        Else
            CR_f77CargoConfianca = True
        End If

ExitPoint:

        If Not RecSet Is Nothing Then
            RecSet.Close()
            RecSet = Nothing
        End If

        Exit Function

TrataErro:

        ' Errors are not reported; they simply yield False.
        CR_f77CargoConfianca = False
        Resume ExitPoint

    End Function

    ''' <summary>
    ''' Joins position classes to salary-table validity rows on company and group, keeping only
    ''' active rows. pTipo 1, 2 or 3 returns CodGrupo, CodTabela or DataVigencia, and any other
    ''' value returns an empty string. With no ORDER BY, the database decides which row comes first
    ''' when several match.
    ''' </summary>
    Function CR_f77GetInfoTabelaSalarial(ByVal pP_EmpCargo As String, ByVal pCodcargo As String, ByVal pCodTabSalario As String, ByVal pTipo As Short) As String
        On Error GoTo TrataErro
        Dim sSql As String
        Dim w_Tabela As String = ""

        sSql = "SELECT CES_TABSAL_VIGENCIA.CodGrupo, CES_TABSAL_VIGENCIA.CodTabela, CES_TABSAL_VIGENCIA.DataVigencia"
        CR_f77GetInfoTabelaSalarial = ""
        sSql = sSql & " FROM "
        sSql = sSql & "CES_CLASSE_CARGO, CES_TABSAL_VIGENCIA"
        sSql = sSql & " WHERE "
        sSql = sSql & "CES_CLASSE_CARGO.CodEmpresa = CES_TABSAL_VIGENCIA.CodEmpresa"
        sSql = sSql & " AND "
        sSql = sSql & "CES_CLASSE_CARGO.CodGrupo = CES_TABSAL_VIGENCIA.CodGrupo"
        sSql = sSql & " AND "
        sSql = sSql & "CES_CLASSE_CARGO.CodEmpresa = '" & Replace(pP_EmpCargo, "'", "''") & "'"
        sSql = sSql & " AND "
        sSql = sSql & "CES_CLASSE_CARGO.CodCargo = '" & Replace(pCodcargo, "'", "''") & "'"
        ' This connector is written before the optional group clause. The optional clause appends
        ' its own trailing AND, so both branches end ready for the Ativa condition.
        sSql = sSql & " AND "
        ' The module option read with arguments 3, 3 decides whether the query is further limited
        ' to the group passed in pCodTabSalario.
        oFAD.CR_fGetOpcaoModulo(3, 3, w_Tabela)
        If Trim(w_Tabela) = "1" Then
            sSql = sSql & "CES_CLASSE_CARGO.CodGrupo = '" & Replace(pCodTabSalario, "'", "''") & "'"
            sSql = sSql & " AND "
        End If
        sSql = sSql & "CES_TABSAL_VIGENCIA.Ativa = 1"

        Dim RecSetMod As ADODB.Recordset = HSIS.BDConexao.Execute(sSql)
        If Not RecSetMod.EOF Then
            Select Case pTipo
                Case 1
                    CR_f77GetInfoTabelaSalarial = "" & RecSetMod.Fields("CodGrupo").Value
                Case 2
                    CR_f77GetInfoTabelaSalarial = "" & RecSetMod.Fields("CodTabela").Value
                Case 3
                    CR_f77GetInfoTabelaSalarial = "" & RecSetMod.Fields("DataVigencia").Value
            End Select
        End If
TheEnd:
        If Not RecSetMod Is Nothing Then
            RecSetMod.Close()
        End If
        RecSetMod = Nothing

        Exit Function
TrataErro:
        Dim lx As Short = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Func: CR_f77GetInfoTabelaSalarial")
        ' When the handler returns 5, execution continues at the statement after the one that
        ' failed instead of jumping to cleanup.
        If lx = 5 Then Resume Next
        CR_f77GetInfoTabelaSalarial = ""
        Resume TheEnd
    End Function


    ''' <summary>
    ''' Returns True when any person matching the CPF or PIS has an exit reason in the
    ''' comma-separated sMotivos list. When both identifiers are blank, it returns False without
    ''' querying.
    ''' </summary>
    Function CR_f77GetListaNegra(ByVal sMotivos As String, Optional ByVal sCPF As String = "", Optional ByVal sPIS As String = "") As Boolean

        Dim sSql As String = ""
        On Error GoTo TrataErro

        If Trim(sCPF) = "" And Trim(sPIS) = "" Then
            CR_f77GetListaNegra = False
            Exit Function
        End If

        CR_f77GetListaNegra = False

        sSql = "SELECT pffCodMotivoSaida FROM PESSOA_FIS_FUNC, PESSOA_FISICA "
        sSql = sSql & " WHERE pfiCodPessoa = pffCodPessoa"

        If sCPF <> "" Then
            ' The parentheses keep the OR inside the join condition. For CPF 123 and PIS 456 the
            ' query gets: And (pfiCPFNumeroDigito = '123' or pfiPISNumeroDigito = '456').
            sSql = sSql & " And (pfiCPFNumeroDigito = '" & Replace(sCPF, "'", "''") & "'"
            If sPIS <> "" Then
                sSql = sSql & " or pfiPISNumeroDigito = '" & Replace(sPIS, "'", "''") & "')"
            Else
                sSql = sSql & ")"
            End If
        Else
            If sPIS <> "" Then
                sSql = sSql & " And pfiPISNumeroDigito = '" & Replace(sPIS, "'", "''") & "'"
            End If
        End If

        ' For sMotivos "3,7" this appends "in (3,7)". An empty sMotivos becomes "in ('')" because
        ' splitting empty text gives one empty item, and that item is quoted.
        sSql = sSql & " And pffCodMotivoSaida in (" & CR_f77MontaListaSql(sMotivos) & ")"

        Dim RecSet As ADODB.Recordset = HSIS.BDConexao.Execute(sSql)
        If Not RecSet.EOF Then
            CR_f77GetListaNegra = True
        End If

ExitPoint:

        If Not RecSet Is Nothing Then
            RecSet.Close()
            RecSet = Nothing
        End If

        Exit Function

TrataErro:

        ' Errors are swallowed and reported as False.
        CR_f77GetListaNegra = False
        Resume ExitPoint

    End Function

    ''' <summary>
    ''' Splits the list on commas and trims each item. An item that parses as a whole number stays
    ''' bare. An item already wrapped in single quotes is re-quoted, and everything else is quoted
    ''' with inner quotes doubled. Example: "1, 'X''Y', Z" becomes 1,'X''Y','Z'.
    ''' </summary>
    Private Function CR_f77MontaListaSql(ByVal pLista As String) As String
        Dim sRet As New System.Text.StringBuilder
        Dim lNum As Long
        For Each sItem As String In Split("" & pLista, ",")
            Dim sValor As String = Trim(sItem)
            If sValor.Length >= 2 AndAlso sValor.StartsWith("'") AndAlso sValor.EndsWith("'") Then
                ' Undoubling before doubling makes both 'a''b' and 'a'b' end up as 'a''b', so
                ' quotes that were already escaped are not doubled twice.
                sValor = "'" & Replace(Replace(sValor.Substring(1, sValor.Length - 2), "''", "'"), "'", "''") & "'"
            ElseIf Not Long.TryParse(sValor, Globalization.NumberStyles.AllowLeadingSign, Globalization.CultureInfo.InvariantCulture, lNum) Then
                sValor = "'" & Replace(sValor, "'", "''") & "'"
            End If
            ' The comma goes before every item except the first, so the result has no trailing
            ' separator.
            If sRet.Length > 0 Then sRet.Append(",")
            sRet.Append(sValor)
        Next
        Return sRet.ToString
    End Function

    ''' <summary>
    ''' Returns the person's trimmed pfuCodMaoObra. It returns an empty string when there is no row,
    ''' when the field is null or when the query fails.
    ''' </summary>
    Function CR_f77GetMDOPFU(ByVal pCodPessoa As Integer) As String
        Dim sSql As String
        Dim RecSet1 As ADODB.Recordset
        Dim sCodMod As String = ""

        On Error GoTo TrataErro


        CR_f77GetMDOPFU = ""

        sSql = "SELECT pfuCodMaoObra FROM PESSOA_FUNC "
        sSql = sSql & " WHERE pfuCodPessoa = " & pCodPessoa

        RecSet1 = HSIS.BDConexao.Execute(sSql)

        If Not RecSet1.EOF Then
            ' Checking for DBNull first gives an empty result for a null field rather than sending
            ' the conversion down the error path.
            If Not IsDBNull(RecSet1.Fields("pfuCodMaoObra").Value) Then
                CR_f77GetMDOPFU = Trim(RecSet1.Fields("pfuCodMaoObra").Value)
            End If
        End If
TheEnd:
        If Not RecSet1 Is Nothing Then
            RecSet1.Close()
            RecSet1 = Nothing
        End If
        Exit Function
TrataErro:
        CR_f77GetMDOPFU = ""
        Resume TheEnd

    End Function

    ''' <summary>
    ''' Returns the month number of the union's sinDataDissidio, so a date in May gives 5. It
    ''' returns 0 when the union is not found or the date is null. On Error Resume Next means a
    ''' failing statement is skipped rather than reported.
    ''' </summary>
    Function CR_f77GetMesDataBase(ByVal pCodSind As String) As Short
        Dim sSql As String
        Dim RecSet1 As ADODB.Recordset

        On Error Resume Next

        sSql = "SELECT * FROM SINDICATO "
        CR_f77GetMesDataBase = False
        sSql = sSql & " WHERE sinCodSindicato = '" & Replace(pCodSind, "'", "''") & "'"
        RecSet1 = HSIS.BDConexao.Execute(sSql)
        If RecSet1.EOF Then
            CR_f77GetMesDataBase = 0
            GoTo TheEnd
        Else
            If IsDBNull(RecSet1.Fields("sinDataDissidio").Value) = False Then
                CR_f77GetMesDataBase = Month(RecSet1.Fields("sinDataDissidio").Value)
            Else
                CR_f77GetMesDataBase = 0
                GoTo TheEnd
            End If
        End If
TheEnd:
        If Not RecSet1 Is Nothing Then
            RecSet1.Close()
        End If
        RecSet1 = Nothing
    End Function

    ''' <summary>
    ''' Returns mteCandidato converted by Val, so text not starting with digits gives 0. It returns
    ''' 2 when the person has no row or the lookup fails.
    ''' </summary>
    Function CR_f77GetmteCandidato(ByVal pCodPessoa As Integer) As Short
        Dim RecSet As ADODB.Recordset

        On Error GoTo TrataErro

        Dim sSql As String = "SELECT mteCandidato FROM MATRICULA_EXTERNA WHERE mteCodPessoa = " & pCodPessoa
        RecSet = HSIS.BDConexao.Execute(sSql)
        If RecSet.EOF Then
            CR_f77GetmteCandidato = 2
        Else
            CR_f77GetmteCandidato = Val(RecSet.Fields("mteCandidato").Value)
        End If
TheEnd:
        If Not RecSet Is Nothing Then
            RecSet.Close()
        End If
        RecSet = Nothing
        Exit Function
TrataErro:
        CR_f77GetmteCandidato = 2
        Resume TheEnd
    End Function

    ''' <summary>
    ''' Assigning the field straight to the String result means a null name fails the conversion,
    ''' and TrataErro then returns an empty string. Names from CR_f77GetNomeAlojamento and
    ''' CR_f77GetNomeCIPA follow the same pattern.
    ''' </summary>
    Function CR_f77GetNomeAgIntegracao(ByVal pCodigo As String) As String

        Dim sSql As String = ""
        Dim RecSet As ADODB.Recordset
        On Error GoTo TrataErro

        sSql = "SELECT eaiNomeAgenteIntegr FROM ESO_AGENTE_INTEGRACAO "
        sSql = sSql & " WHERE eaiCodAgenteIntegr='" & Replace(pCodigo, "'", "''") & "'"

        RecSet = HSIS.BDConexao.Execute(sSql)
        If RecSet.EOF Then
            CR_f77GetNomeAgIntegracao = ""
        Else
            CR_f77GetNomeAgIntegracao = RecSet.Fields("eaiNomeAgenteIntegr").Value
        End If

ExitPoint:
        If Not RecSet Is Nothing Then
            RecSet.Close()
            RecSet = Nothing
        End If
        Exit Function
TrataErro:
        CR_f77GetNomeAgIntegracao = ""
        Resume ExitPoint
    End Function

    Function CR_f77GetNomeAlojamento(ByVal pEmp As String, ByVal pCodAlojamento As String) As String

        Dim sSql As String = ""
        Dim RecSet As ADODB.Recordset
        On Error GoTo TrataErro

        sSql = "SELECT alcRazaoSocial FROM ALJ_CAD_ALOJAMENTO "
        sSql = sSql & " WHERE alcCodEmpresa='" & Replace(pEmp, "'", "''") & "'"
        sSql = sSql & " AND alcCodAlojamento='" & Replace(pCodAlojamento, "'", "''") & "'"

        RecSet = HSIS.BDConexao.Execute(sSql)
        If RecSet.EOF Then
            CR_f77GetNomeAlojamento = ""
        Else
            CR_f77GetNomeAlojamento = RecSet.Fields("alcRazaoSocial").Value
        End If

ExitPoint:
        If Not RecSet Is Nothing Then
            RecSet.Close()
            RecSet = Nothing
        End If
        Exit Function
TrataErro:
        CR_f77GetNomeAlojamento = ""
        Resume ExitPoint
    End Function

    ''' <summary>
    ''' Filters only on brhCodBranch and returns the first match's brhDescricao. With On Error
    ''' Resume Next, a failed query or read just leaves the result as set so far, normally empty.
    ''' </summary>
    Function CR_f77GetNomeBranch(ByVal pCodEmp As String, ByVal pCodBranch As Short) As String

        Dim sSql As String = ""
        Dim RecSet As ADODB.Recordset
        On Error Resume Next
        CR_f77GetNomeBranch = ""
        sSql = "SELECT * FROM CAD_BRANCH WHERE brhCodBranch = " & pCodBranch
        RecSet = HSIS.BDConexao.Execute(sSql)
        If Not RecSet.EOF Then
            CR_f77GetNomeBranch = RecSet.Fields("brhDescricao").Value
        End If
        RecSet.Close()
        RecSet = Nothing

        sSql = ""

    End Function

    ''' <summary>
    ''' Returns Denominacao for the job code, or an empty string when none matches. Errors are
    ''' skipped the same way as in the branch lookup.
    ''' </summary>
    Function CR_f77GetNomeJobId(ByVal pCodJobID As Short) As String

        Dim sSql As String = ""
        Dim RecSet As ADODB.Recordset
        On Error Resume Next
        CR_f77GetNomeJobId = ""
        sSql = "SELECT * FROM CES_JOBID WHERE CodigoJobId = " & pCodJobID
        RecSet = HSIS.BDConexao.Execute(sSql)
        If Not RecSet.EOF Then
            CR_f77GetNomeJobId = RecSet.Fields("Denominacao").Value
        End If
        RecSet.Close()
        RecSet = Nothing

        sSql = ""

    End Function

    ''' <summary>
    ''' The CNES code is matched as quoted text, unlike the numeric branch and job codes above.
    ''' </summary>
    Function CR_f77GetNomeCNES(ByVal pCodCNES As String) As String

        Dim sSql As String = ""
        Dim RecSet As ADODB.Recordset
        On Error Resume Next
        CR_f77GetNomeCNES = ""
        sSql = "SELECT * FROM CAD_CNES WHERE codCNES = '" & Replace(pCodCNES, "'", "''") & "'"
        RecSet = HSIS.BDConexao.Execute(sSql)
        If Not RecSet.EOF Then
            CR_f77GetNomeCNES = RecSet.Fields("NomeUnidade").Value
        End If
        RecSet.Close()
        RecSet = Nothing

        sSql = ""

    End Function

    ''' <summary>
    ''' Both company and instructor code must match. The first matching row's itrNome is returned,
    ''' and an empty string is returned otherwise.
    ''' </summary>
    Function CR_f77GetNomeInstrutor(ByVal pCodEmpresa As String, ByVal pCodInstrutor As String) As String
        Dim sSql As String = ""
        Dim RecSet As ADODB.Recordset
        On Error Resume Next
        CR_f77GetNomeInstrutor = ""
        sSql = "SELECT * FROM TRN_INSTRUTOR WHERE itrCodEmpresa = '" & Replace(pCodEmpresa, "'", "''") & "'"
        sSql = sSql & " AND itrCodInstrutor = '" & Replace(pCodInstrutor, "'", "''") & "'"
        RecSet = HSIS.BDConexao.Execute(sSql)
        If Not RecSet.EOF Then
            CR_f77GetNomeInstrutor = RecSet.Fields("itrNome").Value
        End If
        RecSet.Close()
        RecSet = Nothing

        sSql = ""

    End Function

    Function CR_f77GetNomeCIPA(ByVal pEmp As String, ByVal pCodCipa As String) As String

        Dim sSql As String = ""
        Dim RecSet As ADODB.Recordset
        On Error GoTo TrataErro

        sSql = "SELECT cipDenominacao FROM SAU_CIPA "
        sSql = sSql & " WHERE cipCodEmpresa='" & Replace(pEmp, "'", "''") & "'"
        sSql = sSql & " AND cipCodCIPA='" & Replace(pCodCipa, "'", "''") & "'"

        RecSet = HSIS.BDConexao.Execute(sSql)
        If RecSet.EOF Then
            CR_f77GetNomeCIPA = ""
        Else
            CR_f77GetNomeCIPA = RecSet.Fields("cipDenominacao").Value
        End If

ExitPoint:
        If Not RecSet Is Nothing Then
            RecSet.Close()
            RecSet = Nothing
        End If
        Exit Function
TrataErro:
        CR_f77GetNomeCIPA = ""
        Resume ExitPoint
    End Function

End Class
