' Database lookup helpers for a partial class, each building an SQL string, running it on the
' shared connection CR77LibLogin.HSIS.BDConexao and reading an ADODB recordset. They sum retained
' GPS values for a tomador, check a user's code and password against medico records, check folha
' profile access, move a due date off calendar-listed days, and resolve CNPJ, CEI or person codes
' from a CPF. Each function follows the same error pattern: On Error sends failures to TrataErro.
' There the error is reported through CR77Lib.oErr.CR_TrataErros, a failure result is set, and
' Resume SaiFuncao closes the recordset. Values put into quoted literals have single quotes
' doubled.
Option Strict Off
Option Explicit On

Partial Friend Class o77CRLib

    ''' <summary>
    ''' Sums grpValorRet over the company's GPRS rows for one tomador, if their GRPS code appears in
    ''' REMAG_TRAB for that company and branch. The CGC column is matched when pTpTomador is "1",
    ''' the CEI column otherwise. Only pOpcao = 1 adds anything; any other value returns True with
    ''' pValorRet at 0. On error it returns False, and pValorRet keeps whatever was summed before
    ''' the failure.
    ''' </summary>
    Public Function CR_f76SomaVlrGPSTomador(ByVal pCodEmpresa As String, ByVal pNroFilial As Short, ByVal pTpTomador As String, ByVal pInscrTomador As String, ByVal pOpcao As Short, ByRef pValorRet As Double) As Boolean
        Dim sSQL As String = ""
        Dim rs As ADODB.Recordset
        On Error GoTo TrataErro
        ' Reset first because pValorRet is ByRef and is accumulated in the loop below.
        pValorRet = 0
        ' The trailing "and" is completed by whichever tomador column condition follows.
        sSQL = "SELECT * FROM GPRS WHERE grpCodEmpresa = '" & Replace(pCodEmpresa, "'", "''") & "' and"
        If pTpTomador = "1" Then
            sSQL = sSQL & " grpCodCgcTomador = '" & Replace(pInscrTomador, "'", "''") & "'"
        Else
            sSQL = sSQL & " grpCodCeiTomador = '" & Replace(pInscrTomador, "'", "''") & "'"
        End If
        sSQL = sSQL & " AND grpCodGRPS IN "
        sSQL = sSQL & " (SELECT Distinct rmtCodGrps FROM REMAG_TRAB"
        sSQL = sSQL & " WHERE rmtCodEmpresa = '" & Replace(pCodEmpresa, "'", "''") & "'"
        ' CInt then CStr writes the branch as a bare integer literal, as the numeric column needs
        ' no quotes.
        sSQL = sSQL & " AND rmtNroFilial = " & CStr(CInt(pNroFilial)) & ")"
        rs = CR77LibLogin.HSIS.BDConexao.Execute(sSQL, , 0)
        If Not rs.EOF Then
            Do While Not rs.EOF
                If pOpcao = 1 Then
                    If Not IsDBNull(rs.Fields("grpValorRet").Value) Then
                        ' The field value is joined after "0" and passed through CR_fFormataValor
                        ' before CDbl. Example: rows of 150.25 and 49.75 leave pValorRet at 200.
                        pValorRet = pValorRet + CDbl(CR77Lib.oLib.CR_fFormataValor(0 & rs.Fields("grpValorRet").Value))
                    End If
                End If
                rs.MoveNext()
            Loop
        End If
        CR_f76SomaVlrGPSTomador = True
SaiFuncao:
        ' SaiFuncao is reached both normally and through Resume; if Execute failed, rs was never
        ' assigned, so Close is skipped.
        If Not rs Is Nothing Then
            rs.Close()
        End If
        rs = Nothing
        Exit Function
TrataErro:
        ' Reports the error with the "Soma GPS Tomador" context, then the function returns False.
        CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Soma GPS Tomador")
        CR_f76SomaVlrGPSTomador = False
        Resume SaiFuncao
    End Function

    ''' <summary>
    ''' Returns True when some SAU_MEDICO row of company pEmpExMed has a trimmed code equal to the
    ''' user's code from SIS_USUARIO. CR_ComparaSenhas must also accept the two passwords. The
    ''' $[...] markers are turned into executable SQL by CR_Traduz, and the result is read from
    ''' CR_SQLGerado. A translation failure shows error 1019 and returns False.
    ''' </summary>
    Public Function CR_f76VerificaSeMedico(ByVal pUsrCod As String, ByVal pEmpExMed As String) As Boolean
        Dim rs As ADODB.Recordset
        On Error GoTo TrataErro
        Dim sSQL As String = "SELECT Codigo, Senha FROM SIS_USUARIO WHERE Codigo = $[" & UCase(pUsrCod) & "]"
        Dim sSenhaUsr As String = ""
        Dim sCodigoUsr As String = ""
        Dim sSenhaMed As String = ""
        Dim sCodigoMed As String = ""
        Dim iResp As Short
        CR_f76VerificaSeMedico = False
        With CR77Lib.oSQL
            If .CR_Traduz(sSQL, False) Then
                rs = CR77LibLogin.HSIS.BDConexao.Execute(.CR_SQLGerado, , 0)
            Else
                iResp = CShort(CR77Lib.oErr.CR_ExibeErros(1019, .CR_MsgErro, 16, "Tradução Sql", 0))
                GoTo SaiFuncao
            End If
        End With
        ' With no SIS_USUARIO row, sCodigoUsr and sSenhaUsr stay empty, and the medico rows are
        ' compared against empty strings.
        If Not rs.EOF Then
            sSenhaUsr = CStr(rs.Fields("Senha").Value)
            sCodigoUsr = CStr(rs.Fields("Codigo").Value)
        End If
        ' Closed here because rs is reassigned to the SAU_MEDICO query below.
        rs.Close()
        rs = Nothing
        sSQL = "SELECT smdCodigoUsr, smdSenhaUsr FROM SAU_MEDICO WHERE smdCodEmpresa = $[" & pEmpExMed & "]"
        With CR77Lib.oSQL
            If .CR_Traduz(sSQL, False) Then
                rs = CR77LibLogin.HSIS.BDConexao.Execute(.CR_SQLGerado, , 0)
            Else
                iResp = CShort(CR77Lib.oErr.CR_ExibeErros(1019, .CR_MsgErro, 16, "Tradução Sql", 0))
                GoTo SaiFuncao
            End If
        End With
        sCodigoMed = ""
        sSenhaMed = ""
        Do While Not rs.EOF
            ' NULL columns become empty strings, so CStr never sees DBNull and Trim works on every
            ' row.
            If Not IsDBNull(rs.Fields("smdCodigoUsr").Value) Then
                sCodigoMed = CStr(rs.Fields("smdCodigoUsr").Value)
            Else
                sCodigoMed = ""
            End If
            If Not IsDBNull(rs.Fields("smdSenhaUsr").Value) Then
                sSenhaMed = CStr(rs.Fields("smdSenhaUsr").Value)
            Else
                sSenhaMed = ""
            End If
            ' The first matching row ends the scan; the open recordset is closed at SaiFuncao.
            If sCodigoMed.Trim() = sCodigoUsr.Trim() AndAlso CR77LibLogin.oLogin.CR_ComparaSenhas(sSenhaMed, sSenhaUsr) Then
                CR_f76VerificaSeMedico = True
                Exit Do
            End If
            rs.MoveNext()
        Loop
SaiFuncao:
        If Not rs Is Nothing Then
            rs.Close()
        End If
        rs = Nothing
        Exit Function
TrataErro:
        CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Busca Senha Usuário")
        CR_f76VerificaSeMedico = False
        Resume SaiFuncao
    End Function

    ''' <summary>
    ''' Users with mvarUsrNivel 0 pass without a query. Other users pass only if SIS_PERFIL_FOLHA
    ''' holds a row for pCodFolha under a profile linked to the uppercased mvarUsrNome in
    ''' SIS_USUARIO_PERFIL.
    ''' </summary>
    Public Function CR_f76VerifPerfilFolha(ByVal pCodFolha As String) As Boolean
        On Error GoTo TrataErro
        Dim sSQL As String = ""
        Dim rs As ADODB.Recordset
        If mvarUsrNivel = 0 Then
            CR_f76VerifPerfilFolha = True
        Else
            sSQL = "SELECT * FROM SIS_PERFIL_FOLHA"
            sSQL = sSQL & " WHERE CodFolha = '" & Replace(pCodFolha, "'", "''") & "'"
            sSQL = sSQL & " AND CodPerfil IN"
            sSQL = sSQL & " (SELECT CodPerfil FROM SIS_USUARIO_PERFIL"
            sSQL = sSQL & " WHERE CodUsuario = '" & Replace(UCase(mvarUsrNome), "'", "''") & "')"
            rs = CR77LibLogin.HSIS.BDConexao.Execute(sSQL, , 0)
            If rs.EOF Then
                CR_f76VerifPerfilFolha = False
            Else
                CR_f76VerifPerfilFolha = True
            End If
        End If
SaiFuncao:
        ' On the mvarUsrNivel 0 path rs is never assigned, so this check is what avoids closing
        ' Nothing.
        If Not rs Is Nothing Then
            rs.Close()
        End If
        rs = Nothing
        Exit Function
TrataErro:
        CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Verifica Perfil Folha")
        CR_f76VerifPerfilFolha = False
        Resume SaiFuncao
    End Function

    ''' <summary>
    ''' Returns False without touching pNovoVecto when pVctoOrig is not a date. Otherwise it shifts
    ''' the date by pDiasFlout days, forward when pSinalFlout is 0 and backward otherwise. If the
    ''' shifted date appears in FIN_CALEND_DETALHE for pCodCalend, it steps past the run of
    ''' consecutive listed days. It steps backward when pPagtoTitulo is 0 and forward otherwise.
    ''' </summary>
    Public Function CR_f77AjustaVectoTitulo(ByVal pCodCalend As String, ByVal pVctoOrig As String, ByVal pDiasFlout As Short, ByVal pSinalFlout As Short, ByVal pPagtoTitulo As Short, ByRef pNovoVecto As String) As Boolean
        Dim rs As ADODB.Recordset
        Dim sSQL As String = ""
        On Error GoTo TrataErro
        CR_f77AjustaVectoTitulo = False
        If VBLibrary.VB6Methods.IsDate6(pVctoOrig) Then
            ' Default result; on the calendar path it is overwritten only when at least one listed
            ' day was counted.
            pNovoVecto = pVctoOrig
            Dim sVecto As String
            If pDiasFlout <> 0 Then
                If pSinalFlout = 0 Then
                    sVecto = CStr(VBLibrary.VB6VariantMethods.DateAdd6("d", pDiasFlout, CDate(pVctoOrig)))
                Else
                    sVecto = CStr(VBLibrary.VB6VariantMethods.DateAdd6("d", -1 * pDiasFlout, CDate(pVctoOrig)))
                End If
            Else
                sVecto = pVctoOrig
            End If
            sSQL = "SELECT * FROM FIN_CALEND_DETALHE "
            sSQL = sSQL & " WHERE CodCalend = '" & Replace(pCodCalend, "'", "''") & "'"
            ' CR_FormatData renders the date as a literal for the database type in mvarTipoBanco.
            sSQL = sSQL & " AND Dia = " & CR77Lib.oLib.CR_FormatData(sVecto, mvarTipoBanco)
            Dim iQtdDias As Short
            Dim sData As String
            rs = CR77LibLogin.HSIS.BDConexao.Execute(sSQL, , 0)
            ' The shifted date is not listed in the calendar, so it is returned as it is.
            If rs.EOF Then
                CR_f77AjustaVectoTitulo = True
                pNovoVecto = sVecto
            Else
                iQtdDias = 0
                sData = sVecto
                sSQL = "SELECT * FROM FIN_CALEND_DETALHE "
                sSQL = sSQL & " WHERE CodCalend = '" & Replace(pCodCalend, "'", "''") & "'"
                ' The sort order matches the walking direction, so the rows come back in the same
                ' order the loop steps through dates.
                If pPagtoTitulo = 0 Then
                    sSQL = sSQL & " AND Dia <= " & CR77Lib.oLib.CR_FormatData(sData, mvarTipoBanco)
                    sSQL = sSQL & " ORDER BY Dia DESC"
                Else
                    sSQL = sSQL & " AND Dia >= " & CR77Lib.oLib.CR_FormatData(sData, mvarTipoBanco)
                    sSQL = sSQL & " ORDER BY Dia ASC"
                End If
                rs.Close()
                rs = Nothing
                rs = CR77LibLogin.HSIS.BDConexao.Execute(sSQL, , 0)
                ' The loop starts only if the first row is the shifted date itself; a DateDiff6
                ' result of 0 means the same day.
                If Not rs.EOF AndAlso VBLibrary.VB6VariantMethods.DateDiff6("d", rs.Fields("Dia").Value, CDate(sData), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) = 0 Then
                    Do While Not rs.EOF
                        ' A gap in the listed days ends the run. Example: shifted date the 10th,
                        ' rows 10th, 11th, 15th, pPagtoTitulo 1. Two days are counted and the
                        ' result is the 12th.
                        If VBLibrary.VB6VariantMethods.DateDiff6("d", rs.Fields("Dia").Value, CDate(sData), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) <> 0 Then
                            Exit Do
                        End If
                        iQtdDias = iQtdDias + 1
                        If pPagtoTitulo = 0 Then
                            sData = CStr(VBLibrary.VB6VariantMethods.DateAdd6("d", -1, CDate(sData)))
                        Else
                            sData = CStr(VBLibrary.VB6VariantMethods.DateAdd6("d", 1, CDate(sData)))
                        End If
                        rs.MoveNext()
                    Loop
                    If iQtdDias <> 0 Then
                        If pPagtoTitulo = 0 Then
                            ' The counted days are applied to sVecto, not to the original date, so
                            ' the flout shift is kept.
                            pNovoVecto = CStr(VBLibrary.VB6VariantMethods.DateAdd6("d", -1 * iQtdDias, CDate(sVecto)))
                        Else
                            pNovoVecto = CStr(VBLibrary.VB6VariantMethods.DateAdd6("d", iQtdDias, CDate(sVecto)))
                        End If
                    End If
                End If
                CR_f77AjustaVectoTitulo = True
            End If
        End If
SaiFuncao:
        If Not rs Is Nothing Then
            rs.Close()
        End If
        rs = Nothing
        Exit Function
TrataErro:
        CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Próximo Dia Útil")
        CR_f77AjustaVectoTitulo = False
        Resume SaiFuncao
    End Function

    ''' <summary>
    ''' Returns pjuCGCCompleto from the first PESSOA_JURIDICA row of CodPessoa. It returns an empty
    ''' string when there is no row or on error.
    ''' </summary>
    Public Function CR_f77BuscaCNPJ(ByVal CodPessoa As Integer) As String
        Dim sSQL As String = ""
        Dim rs As ADODB.Recordset
        On Error GoTo TrataErro
        sSQL = "SELECT * FROM PESSOA_JURIDICA WHERE pjuCodPessoa = " & CStr(CodPessoa)
        rs = CR77LibLogin.HSIS.BDConexao.Execute(sSQL, , 0)
        If Not rs.EOF Then
            ' Concatenating with the empty string turns the field value into a String.
            CR_f77BuscaCNPJ = "" & rs.Fields("pjuCGCCompleto").Value
        Else
            CR_f77BuscaCNPJ = ""
        End If
        sSQL = ""
SaiFuncao:
        If Not rs Is Nothing Then
            rs.Close()
        End If
        rs = Nothing
        Exit Function
TrataErro:
        CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Busca CNPJ")
        CR_f77BuscaCNPJ = ""
        Resume SaiFuncao
    End Function

    ''' <summary>
    ''' Returns the CNPJ when pjuTipoPJuridica is 1 and the CEI number for any other type. It
    ''' returns an empty string when there is no row or on error.
    ''' </summary>
    Public Function CR_f77BuscaCNPJCEI(ByVal CodPessoa As Integer) As String
        Dim sSQL As String = ""
        Dim rs As ADODB.Recordset
        On Error GoTo TrataErro
        sSQL = "SELECT * FROM PESSOA_JURIDICA WHERE pjuCodPessoa = " & CStr(CodPessoa)
        rs = CR77LibLogin.HSIS.BDConexao.Execute(sSQL, , 0)
        If Not rs.EOF Then
            If rs.Fields("pjuTipoPJuridica").Value = 1 Then
                CR_f77BuscaCNPJCEI = "" & rs.Fields("pjuCGCCompleto").Value
            Else
                CR_f77BuscaCNPJCEI = "" & rs.Fields("pjuCEINumero").Value
            End If
        Else
            CR_f77BuscaCNPJCEI = ""
        End If
        sSQL = ""
SaiFuncao:
        If Not rs Is Nothing Then
            rs.Close()
        End If
        rs = Nothing
        Exit Function
TrataErro:
        CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Busca CNPJ/CEI")
        CR_f77BuscaCNPJCEI = ""
        Resume SaiFuncao
    End Function

    ''' <summary>
    ''' Counts joined PESSOA_FISICA and MATRICULA_EXTERNA rows for the CPF, narrowed by pNroMatr
    ''' when it is positive. A count of 0 returns 0, more than one returns -1, and exactly one
    ''' returns that row's pfiCodPessoa. The count is of joined rows, so one person with two
    ''' external registrations gives -1 when pNroMatr is 0.
    ''' </summary>
    Public Function CR_f77BuscaCodPessoaPeloCPF(ByVal pCPFNumeroDigito As String, Optional ByVal pNroMatr As Integer = 0) As Integer
        On Error GoTo TrataErro
        Dim rs As ADODB.Recordset
        Dim sFrom As String = " FROM PESSOA_FISICA, MATRICULA_EXTERNA "
        Dim sSQL As String = ""
        sFrom = sFrom & " WHERE mteCodPessoa = pfiCodPessoa "
        sFrom = sFrom & " AND pfiCPFNumeroDigito = '" & Replace(pCPFNumeroDigito, "'", "''") & "'"
        If pNroMatr > 0 Then
            sFrom = sFrom & " AND mteNroMatrExterno = " & CStr(pNroMatr)
        End If
        sSQL = "SELECT COUNT(1) AS TotReg" & sFrom
        rs = CR77LibLogin.HSIS.BDConexao.Execute(sSQL, , 0)
        ' Val on the text "0" & value yields the number, e.g. "0" & "3" gives "03", which is 3.
        Dim dTotReg As Double = Val(0 & rs.Fields("TotReg").Value)
        rs.Close()
        rs = Nothing
        If dTotReg = 0 Then
            CR_f77BuscaCodPessoaPeloCPF = 0
        ElseIf dTotReg > 1 Then
            CR_f77BuscaCodPessoaPeloCPF = -1
        Else
            sSQL = "SELECT pfiCodPessoa" & sFrom
            rs = CR77LibLogin.HSIS.BDConexao.Execute(sSQL, , 0)
            If Not rs.EOF Then
                CR_f77BuscaCodPessoaPeloCPF = CInt(rs.Fields("pfiCodPessoa").Value)
            End If
        End If
SaiFuncao:
        If Not rs Is Nothing Then
            rs.Close()
        End If
        rs = Nothing
        Exit Function
TrataErro:
        CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "CR_f77BuscaCodPessoaPeloCPF")
        ' Errors return 0, the same value as "not found".
        CR_f77BuscaCodPessoaPeloCPF = 0
        Resume SaiFuncao
    End Function

    ''' <summary>
    ''' Prefers joined rows whose mteUltSituacao is not '3'. If none exist, it searches only the '3'
    ''' rows instead. In either case it returns the pfiCodPessoa of the row with the earliest
    ''' pfuDtInicioContrato, or 0 when nothing matches or on error.
    ''' </summary>
    Public Function CR_f77BuscaCodPessoaPeloCPF_PrefereAtivo(ByVal pCPFNumeroDigito As String) As Integer
        On Error GoTo TrataErro
        Dim rs As ADODB.Recordset
        Dim sFrom As String = " FROM PESSOA_FISICA, MATRICULA_EXTERNA, PESSOA_FUNC "
        Dim sSQL As String = ""
        sFrom = sFrom & " WHERE mteCodPessoa = pfiCodPessoa AND pfuCodPessoa = mteCodPessoa "
        sFrom = sFrom & " AND pfiCPFNumeroDigito = '" & Replace(pCPFNumeroDigito, "'", "''") & "'"
        sFrom = sFrom & " AND mteUltSituacao <> '3'"
        sSQL = "SELECT COUNT(1) AS TotReg" & sFrom
        rs = CR77LibLogin.HSIS.BDConexao.Execute(sSQL, , 0)
        If Val(0 & rs.Fields("TotReg").Value) = 0 Then
            ' Replace depends on the exact text of the clause added above; change both together or
            ' the swap silently does nothing.
            sFrom = Replace(sFrom, " AND mteUltSituacao <> '3'", " AND mteUltSituacao = '3'")
            sFrom = sFrom & " Order by pfuDtInicioContrato"
            sSQL = "SELECT pfiCodPessoa" & sFrom
        Else
            sFrom = sFrom & " Order by pfuDtInicioContrato"
            sSQL = "SELECT pfiCodPessoa" & sFrom
        End If
        rs.Close()
        rs = Nothing
        rs = CR77LibLogin.HSIS.BDConexao.Execute(sSQL, , 0)
        If rs.EOF Then
            CR_f77BuscaCodPessoaPeloCPF_PrefereAtivo = 0
        Else
            CR_f77BuscaCodPessoaPeloCPF_PrefereAtivo = CInt(rs.Fields("pfiCodPessoa").Value)
        End If
SaiFuncao:
        If Not rs Is Nothing Then
            rs.Close()
        End If
        rs = Nothing
        Exit Function
TrataErro:
        CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "CR_f77BuscaCodPessoaPeloCPF_LIST")
        CR_f77BuscaCodPessoaPeloCPF_PrefereAtivo = 0
        Resume SaiFuncao
    End Function

    ''' <summary>
    ''' Searches the CPF within the current company (HSIS.CodEmpresa). It returns 0 when nothing is
    ''' found, 1 for a single row and 2 for several rows. For a single row, pCodPessoa and
    ''' pListaCodPessoa both get that code. For several rows, pCodPessoa gets the lowest code and
    ''' pListaCodPessoa the codes in ascending order, e.g. "15,42".
    ''' </summary>
    Public Function CR_f77BuscaCodPessoaAtivaPeloCPF(ByVal pCPFNumeroDigito As String, ByRef pCodPessoa As Integer, ByRef pListaCodPessoa As String) As Short
        On Error GoTo TrataErro
        Dim rs As ADODB.Recordset
        Dim sFrom As String = " FROM PESSOA_FISICA,  MATRICULA_EXTERNA "
        Dim sSQL As String = ""
        ' The ByRef outputs are cleared first so that callers see empty values on the not-found
        ' path.
        pCodPessoa = 0
        pListaCodPessoa = ""
        sFrom = sFrom & "  WHERE pfiCPFNumeroDigito = '" & Replace(pCPFNumeroDigito, "'", "''") & "'"
        sFrom = sFrom & " AND mteCodPessoa=pfiCodPessoa"
        sFrom = sFrom & " and mteCodEmpresa = '" & Replace(CR77LibLogin.HSIS.CodEmpresa, "'", "''") & "'"
        sSQL = "SELECT COUNT(1) AS TotReg" & sFrom
        rs = CR77LibLogin.HSIS.BDConexao.Execute(sSQL, , 0)
        Dim dTotReg As Double = Val(0 & rs.Fields("TotReg").Value)
        rs.Close()
        rs = Nothing
        If dTotReg = 0 Then
            CR_f77BuscaCodPessoaAtivaPeloCPF = 0
            pCodPessoa = 0
        ElseIf dTotReg > 1 Then
            CR_f77BuscaCodPessoaAtivaPeloCPF = 2
            sSQL = "SELECT pfiCodPessoa" & sFrom
            sSQL = sSQL & " ORDER BY pfiCodPessoa ASC"
            rs = CR77LibLogin.HSIS.BDConexao.Execute(sSQL, , 0)
            If Not rs.EOF Then
                pCodPessoa = CInt(rs.Fields("pfiCodPessoa").Value)
                ' The list starts with the first code, and a comma goes before each later code, so
                ' there is no trailing separator.
                pListaCodPessoa = CStr(rs.Fields("pfiCodPessoa").Value)
                rs.MoveNext()
                Do While Not rs.EOF
                    pListaCodPessoa = pListaCodPessoa & ","
                    pListaCodPessoa = pListaCodPessoa & rs.Fields("pfiCodPessoa").Value
                    rs.MoveNext()
                Loop
            End If
        Else
            sSQL = "SELECT pfiCodPessoa" & sFrom
            rs = CR77LibLogin.HSIS.BDConexao.Execute(sSQL, , 0)
            If Not rs.EOF Then
                ' The result stays 0 if the row vanished between the count and this select.
                CR_f77BuscaCodPessoaAtivaPeloCPF = 1
                pCodPessoa = CInt(rs.Fields("pfiCodPessoa").Value)
                pListaCodPessoa = CStr(rs.Fields("pfiCodPessoa").Value)
            End If
        End If
SaiFuncao:
        If Not rs Is Nothing Then
            rs.Close()
        End If
        rs = Nothing
        Exit Function
TrataErro:
        CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "CR_f77BuscaCodPessoaAtivaPeloCPF")
        CR_f77BuscaCodPessoaAtivaPeloCPF = 0
        pCodPessoa = 0
        Resume SaiFuncao
    End Function

End Class
