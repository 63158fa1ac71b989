' Looks up single values from the database by building SQL text from the parameters, running it on
' the shared connection CR77LibLogin.HSIS.BDConexao and reading the first row of the returned
' ADODB recordset. String parameters have each single quote doubled before they go inside a quoted
' literal, and numeric ones are concatenated directly. Most functions follow one shape: set a
' default return, run the query, replace the default only when a row exists, then close the
' recordset under the ErrorHandler label. Errors jump to ErrorResume, which sets a fallback (some
' also report through CR77Lib.oErr.CR_ExibeErros) and resumes at ErrorHandler so the close still
' runs. CR_f77SetEquipamentoEpiEpc writes the TPEQUIP cadCodRAIS values that
' CR_f77VerifEquipamentoEpiEpc and CR_f77GetEquipamentoEpiEpc read.
Partial Friend Class o77CRLib

#Region "Funções Internas da Biblioteca--------------------------------------------------------------------"
    ''' <summary>
    ''' Returns a numeric attribute of the RGL_GRUPO_HORARIO row matching company and group code,
    ''' chosen by pTpInf; only pTpInf = 1 is handled, giving CHSemanal, and any other pTpInf, a
    ''' missing row or a null CHSemanal all give 0.
    ''' </summary>
    Public Function CR_f76GetInfGrupoHorario(pEmp As String, pCodGrpHor As String, pTpInf As Short) As Double
        On Error GoTo ErrorResume

        Dim SQL As String
        Dim rs As ADODB.Recordset

        SQL = "SELECT * FROM RGL_GRUPO_HORARIO WHERE CodEmpresa='" & Replace(pEmp, "'", "''") & "'"
        CR_f76GetInfGrupoHorario = 0

        SQL = SQL & " AND CodGrupo='" & Replace(pCodGrpHor, "'", "''") & "'"
        rs = CR77LibLogin.HSIS.BDConexao.Execute(SQL)

        If Not rs.EOF Then
            If pTpInf = 1 Then
                If Not IsDBNull(rs("CHSemanal").Value) Then
                    CR_f76GetInfGrupoHorario = CDbl(rs("CHSemanal").Value)
                Else
                    CR_f76GetInfGrupoHorario = 0.0
                End If
            End If
        End If

' The normal path falls through into this label, so the recordset is closed on success as well as
' after an error, and Exit Function keeps execution from running into ErrorResume.
ErrorHandler:
        If (Not rs Is Nothing) Then
            rs.Close()
        End If
        rs = Nothing
        Exit Function
ErrorResume:
        ' The error is shown with a caption naming this lookup, then the result is forced to 0
        ' before cleanup.
        CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Busca Informações Grupo Horário", 0)
        CR_f76GetInfGrupoHorario = 0
        Resume ErrorHandler
    End Function

    ''' <summary>
    ''' Returns the trimmed Denominacao of a CES_CARGO row for the company and code, or "" when none
    ''' matches; on an error the input code pCodcargo is returned in place of a name.
    ''' </summary>
    Public Function CR_f76GetNomeCargo(pEmp As String, pCodcargo As String) _
                    As String
        On Error GoTo ErrorResume

        Dim SQL As String
        Dim rs As ADODB.Recordset

        SQL = "SELECT Denominacao FROM CES_CARGO "

        CR_f76GetNomeCargo = ""

        SQL = SQL & " WHERE CodEmpresa = '" & Replace(pEmp, "'", "''") & "' "

        SQL = SQL & " AND CodCargo ='" & Replace(pCodcargo, "'", "''") & "'"

        rs = CR77LibLogin.HSIS.BDConexao.Execute(SQL)

        If Not rs.EOF Then
            CR_f76GetNomeCargo = Trim(rs("Denominacao").Value) & ""
        End If

        ' Jumping over ErrorResume keeps the normal path from reaching its Resume, which is only
        ' valid while an error is being handled.
        GoTo ErrorHandler

ErrorResume:
        CR_f76GetNomeCargo = pCodcargo
        Resume ErrorHandler

ErrorHandler:
        If (Not rs Is Nothing) Then
            rs.Close()
        End If
        rs = Nothing
        Exit Function
    End Function
    ''' <summary>
    ''' Same name lookup as CR_f76GetNomeCargo, but pEmp is matched on
    ''' EMPRESA_DESCRITOR.dcrCodEmpresa and that row's dcrCodEmpCargo must equal
    ''' CES_CARGO.CodEmpresa. So if company A has dcrCodEmpCargo B, the code is looked up among B's
    ''' rows.
    ''' </summary>
    Public Function CR_f77GetNomeCargo(pEmp As String, pCodcargo As String) _
                    As String
        On Error GoTo ErrorResume

        Dim SQL As String
        Dim rs As ADODB.Recordset

        ' The two tables are joined only through the WHERE conditions added below; SELECT * brings
        ' back columns from both.
        SQL = "SELECT * FROM CES_CARGO, EMPRESA_DESCRITOR "

        CR_f77GetNomeCargo = ""

        SQL = SQL & " WHERE dcrCodEmpresa = '" & Replace(pEmp, "'", "''") & "'"
        SQL = SQL & " And dcrCodEmpCargo = CodEmpresa"
        SQL = SQL & " AND CodCargo ='" & Replace(pCodcargo, "'", "''") & "'"

        rs = CR77LibLogin.HSIS.BDConexao.Execute(SQL)

        If Not rs.EOF Then
            CR_f77GetNomeCargo = Trim(rs("Denominacao").Value) & ""
        End If

        GoTo ErrorHandler

ErrorResume:
        ' As in CR_f76GetNomeCargo, a failure returns the code itself.
        CR_f77GetNomeCargo = pCodcargo
        Resume ErrorHandler

ErrorHandler:
        If (Not rs Is Nothing) Then
            rs.Close()
        End If
        rs = Nothing
        Exit Function
    End Function
    ''' <summary>
    ''' Returns eqiDenominacao for the company's equipment code, or "" when no row matches or on
    ''' error.
    ''' </summary>
    Public Function CR_f76GetNomeEquipamento(ByVal pEmp As String, ByVal pCodEquipamento As String) As String
        On Error GoTo ErrorResume

        Dim SQL As String
        Dim rs As ADODB.Recordset

        SQL = "SELECT * FROM EQUIPAMENTO"

        CR_f76GetNomeEquipamento = ""

        SQL = SQL & " WHERE eqiCodEmpresa = '" & Replace(pEmp, "'", "''") & "'"

        SQL = SQL & " AND eqiCodEquipamento = '" &
              Replace(pCodEquipamento, "'", "''") & "'"

        rs = CR77LibLogin.HSIS.BDConexao.Execute(SQL)

        If Not rs.EOF Then
            ' Unlike the cargo lookups, the value is assigned without Trim or concatenation with
            ' "".
            CR_f76GetNomeEquipamento = rs("eqiDenominacao").Value
        End If

        GoTo ErrorHandler

ErrorResume:
        CR_f76GetNomeEquipamento = ""
        Resume ErrorHandler

ErrorHandler:
        If (Not rs Is Nothing) Then
            rs.Close()
        End If
        rs = Nothing
        Exit Function
    End Function


    ''' <summary>
    ''' Finds the equipment, follows its eqiTipoEquipamento to the TPEQUIP row with the same
    ''' cadCodDetAssunto, and returns that row's cadCodRAIS; "" when either row is missing or on
    ''' error.
    ''' </summary>
    Public Function CR_f77GetEquipamentoEpiEpc(ByVal pEmp As String, ByVal pCodEquipamento As String) As String
        On Error GoTo ErrorResume

        Dim SQL As String
        Dim rs As ADODB.Recordset

        SQL = "SELECT * FROM EQUIPAMENTO, TPEQUIP"

        CR_f77GetEquipamentoEpiEpc = ""

        SQL = SQL & " WHERE eqiCodEmpresa = '" & Replace(pEmp, "'", "''") & "'"
        SQL = SQL & " AND eqiCodEquipamento = '" & Replace(pCodEquipamento, "'", "''") & "'"
        ' This condition is the join: equipment whose type has no TPEQUIP row produces no row at
        ' all, and so "".
        SQL = SQL & " AND eqiTipoEquipamento = cadCodDetAssunto"

        rs = CR77LibLogin.HSIS.BDConexao.Execute(SQL)

        If Not rs.EOF Then
            CR_f77GetEquipamentoEpiEpc = rs("cadCodRAIS").Value
        End If

        GoTo ErrorHandler

ErrorResume:
        CR_f77GetEquipamentoEpiEpc = ""
        Resume ErrorHandler

ErrorHandler:
        If (Not rs Is Nothing) Then
            rs.Close()
        End If
        rs = Nothing
        Exit Function
    End Function


    ''' <summary>
    ''' Scans every TPEQUIP row and returns True only if each has a cadCodRAIS that, once trimmed,
    ''' is "1", "2" or "9"; the scan stops at the first null or other value. An empty table returns
    ''' True and any error returns False.
    ''' </summary>
    Public Function CR_f77VerifEquipamentoEpiEpc() As Boolean
        On Error GoTo ErrorResume

        Dim SQL As String
        Dim rs As ADODB.Recordset

        SQL = "SELECT * FROM TPEQUIP"

        rs = CR77LibLogin.HSIS.BDConexao.Execute(SQL)
        ' The result starts True and the loop can only lower it, e.g. rows "1", " 9 ", "3" end
        ' False at the third row.
        CR_f77VerifEquipamentoEpiEpc = True

        While Not rs.EOF
            If IsDBNull(rs("cadCodRAIS").Value) Then
                CR_f77VerifEquipamentoEpiEpc = False
                Exit While
            Else
                ' Trimming lets " 2" pass, while "02" still fails because the comparison is on
                ' text.
                If (Trim(rs("cadCodRAIS").Value) <> "1") And (Trim(rs("cadCodRAIS").Value) <> "2") And (Trim(rs("cadCodRAIS").Value) <> "9") Then
                    CR_f77VerifEquipamentoEpiEpc = False
                    Exit While
                End If
            End If

            rs.MoveNext()
        End While

        GoTo ErrorHandler

ErrorResume:
        CR_f77VerifEquipamentoEpiEpc = False
        Resume ErrorHandler

ErrorHandler:
        If (Not rs Is Nothing) Then
            rs.Close()
        End If
        rs = Nothing
        Exit Function
    End Function


    ''' <summary>
    ''' Sets cadCodRAIS to pTipoEquipamentoEpiEpc on every TPEQUIP row whose cadCodDetAssunto equals
    ''' pTipoEquipamento, and returns True unless the UPDATE raises an error; matching zero rows
    ''' still returns True.
    ''' </summary>
    Public Function CR_f77SetEquipamentoEpiEpc(ByVal pTipoEquipamento As String,
                                               ByVal pTipoEquipamentoEpiEpc As String) As Boolean
        On Error GoTo ErrorResume

        Dim SQL As String
        Dim rs As ADODB.Recordset

        SQL = "UPDATE TPEQUIP SET "

        CR_f77SetEquipamentoEpiEpc = True
        SQL = SQL & "cadCodRAIS = '" & Replace(pTipoEquipamentoEpiEpc, "'", "''") & "'"
        SQL = SQL & " WHERE cadCodDetAssunto = '" & Replace(pTipoEquipamento, "'", "''") & "'"

        ' The statement is run for its effect only; adCmdUnspecified leaves ADO to decide how to
        ' treat the text.
        CR77LibLogin.HSIS.BDConexao.Execute(SQL, , ADODB.CommandTypeEnum.adCmdUnspecified)

        GoTo ErrorHandler

ErrorResume:
        CR_f77SetEquipamentoEpiEpc = False
        Resume ErrorHandler

ErrorHandler:
        If (Not rs Is Nothing) Then
            rs.Close()
        End If
        rs = Nothing
        Exit Function
    End Function
    ''' <summary>
    ''' Builds the path of a report file from RELDOC_DETAL.rldNomeExt: a name passing the drive-path
    ''' test below is returned as stored, otherwise it is placed under mvarDirSistema's RELATS
    ''' folder, so 'folha.rpt' becomes mvarDirSistema &amp; "RELATS\folha.rpt".
    ''' </summary>
    Public Function CR_f76GetNomeExtRel(pCodIdent As String, pCodRelat As String) _
                    As String
        On Error GoTo ErrorResume

        Dim SQL As String
        Dim rs As ADODB.Recordset
        Dim NomeExtRel As String

        SQL = "SELECT * FROM RELDOC_DETAL "

        NomeExtRel = ""
        CR_f76GetNomeExtRel = ""

        SQL = SQL & " WHERE rldCodIdent = '" & Replace(pCodIdent, "'", "''") & "'"
        SQL = SQL & " AND  rldCodDetal = '" & Replace(pCodRelat, "'", "''") & "'"

        rs = CR77LibLogin.HSIS.BDConexao.Execute(SQL)

        ' With no row, NomeExtRel stays "", both InStr calls give 0, 0 And 0 is 0, and the result
        ' is the bare RELATS folder path.
        If Not rs.EOF Then NomeExtRel = rs("rldNomeExt").Value

        ' The two InStr positions are combined with And: for 'C:\rel\folha.rpt' the backslash is
        ' at 3 and the colon at 2, 3 And 2 is 2, nonzero, so the name is kept unchanged.
        If InStr(NomeExtRel, "\") And InStr(NomeExtRel, ":") Then
            CR_f76GetNomeExtRel = NomeExtRel
        Else
            ' No separator is inserted between mvarDirSistema and "RELATS\".
            CR_f76GetNomeExtRel = mvarDirSistema & "RELATS\" &
                                  NomeExtRel
        End If

        GoTo ErrorHandler

ErrorResume:
        CR_f76GetNomeExtRel = ""
        Resume ErrorHandler

ErrorHandler:
        If (Not rs Is Nothing) Then
            rs.Close()
        End If
        rs = Nothing
        Exit Function
    End Function
    ''' <summary>
    ''' Returns the first rldCodDetal, in ascending order, registered for the report identifier, or
    ''' "" when there is none or on error.
    ''' </summary>
    Public Function CR_f77GetCodRel(pCodIdent As String) _
                    As String
        On Error GoTo ErrorResume

        Dim SQL As String
        Dim rs As ADODB.Recordset

        SQL = "SELECT * FROM RELDOC_DETAL "

        CR_f77GetCodRel = ""

        SQL = SQL & " WHERE rldCodIdent = '" & Replace(pCodIdent, "'", "''") & "'"
        ' The sort makes the choice repeatable when an identifier has several rows.
        SQL = SQL & " ORDER BY  rldCodDetal ASC"

        rs = CR77LibLogin.HSIS.BDConexao.Execute(SQL)

        If Not rs.EOF Then
            CR_f77GetCodRel = "" & rs("rldCodDetal").Value
        End If

' Reached by falling through from the lookup as well as by Resume from ErrorResume.
ErrorHandler:
        If (Not rs Is Nothing) Then
            rs.Close()
        End If
        rs = Nothing
        Exit Function
ErrorResume:
        CR_f77GetCodRel = ""
        Resume ErrorHandler
    End Function
    ''' <summary>
    ''' Returns the trimmed gcfDenominacao for a course group code; unlike most lookups here there
    ''' is no company filter.
    ''' </summary>
    Public Function CR_f76GetNomeGrupoCursos(pCodGrupoCurso As String) _
                    As String
        On Error GoTo ErrorResume

        Dim SQL As String
        Dim rs As ADODB.Recordset

        SQL = "SELECT gcfDenominacao FROM CRL_GRUPO_FE "

        CR_f76GetNomeGrupoCursos = ""

        SQL = SQL & " WHERE gcfCodGrupo = '" & Replace(pCodGrupoCurso, "'", "''") & "' "

        rs = CR77LibLogin.HSIS.BDConexao.Execute(SQL)

        If Not rs.EOF Then
            CR_f76GetNomeGrupoCursos = Trim(rs("gcfDenominacao").Value) & ""
        End If

        GoTo ErrorHandler

ErrorResume:
        ' No value is set here, so a failure in the query or read leaves the "" assigned before
        ' it, and nothing is reported.
        Resume ErrorHandler

ErrorHandler:
        If (Not rs Is Nothing) Then
            rs.Close()
        End If
        rs = Nothing
        Exit Function
    End Function
    ''' <summary>
    ''' Returns DenominacaoGrupo for the group code, or "" when no row matches. It uses On Error
    ''' Resume Next instead of labels, so a failing statement is skipped, nothing is reported and
    ''' execution carries on to the close.
    ''' </summary>
    Public Function CR_f76GetNomeGrupoFator(pCodGrupo As String) As String
        On Error Resume Next

        Dim SQL As String
        Dim rs As ADODB.Recordset

        SQL = "SELECT G.DenominacaoGrupo"

        SQL = SQL & " FROM CAD_GRUPO_FATOR G"

        SQL = SQL & " WHERE G.CodGrupoFator = '" & Replace(pCodGrupo, "'", "''") & "'"

        rs = CR77LibLogin.HSIS.BDConexao.Execute(SQL)

        If rs.EOF Then
            CR_f76GetNomeGrupoFator = ""
        Else
            CR_f76GetNomeGrupoFator = "" & rs("DenominacaoGrupo").Value
        End If

        ' The Nothing check matters here because a failed Execute leaves rs unassigned and
        ' execution still reaches this line.
        If (Not rs Is Nothing) Then rs.Close()
        rs = Nothing
    End Function
    ''' <summary>
    ''' Reads the same RGL_GRUPO_HORARIO row as CR_f76GetInfGrupoHorario but returns Descricao; a
    ''' missing row, a null Descricao or an error gives "", and errors are not reported.
    ''' </summary>
    Public Function CR_f76GetNomeGrupoHorario(pEmp As String, pCodGrpHor As String) _
                    As String
        On Error GoTo ErrorResume

        Dim SQL As String
        Dim rs As ADODB.Recordset

        SQL = "SELECT * FROM RGL_GRUPO_HORARIO WHERE CodEmpresa='" & Replace(pEmp, "'", "''") & "'"
        CR_f76GetNomeGrupoHorario = ""

        SQL = SQL & " AND CodGrupo='" & Replace(pCodGrpHor, "'", "''") & "'"
        rs = CR77LibLogin.HSIS.BDConexao.Execute(SQL)
        If Not rs.EOF Then
            If Not IsDBNull(rs("Descricao").Value) Then
                CR_f76GetNomeGrupoHorario = rs("Descricao").Value
            End If
        End If

ErrorHandler:
        If (Not rs Is Nothing) Then
            rs.Close()
        End If
        rs = Nothing
        Exit Function
ErrorResume:
        CR_f76GetNomeGrupoHorario = ""
        Resume ErrorHandler
    End Function
    ''' <summary>
    ''' Returns Denominacao of the CES_TABSAL_HEADER row where company, group and table code all
    ''' match, or "" when none does or on error.
    ''' </summary>
    Public Function CR_f76GetNomeTabSal(ByVal pEmp As String, ByVal pCodGrupo As String, ByVal pCodTab As String) _
                    As String
        On Error GoTo ErrorResume

        Dim SQL As String
        Dim rs As ADODB.Recordset

        SQL = "SELECT Denominacao FROM CES_TABSAL_HEADER "

        SQL = SQL & " WHERE CodEmpresa = '" & Replace(pEmp, "'", "''") & "'"
        SQL = SQL & " AND CodGrupo = '" & Replace(pCodGrupo, "'", "''") & "'"
        SQL = SQL & " AND CodTabela = '" & Replace(pCodTab, "'", "''") & "'"

        rs = CR77LibLogin.HSIS.BDConexao.Execute(SQL)

        If rs.EOF Then
            CR_f76GetNomeTabSal = ""
        Else
            CR_f76GetNomeTabSal = rs("Denominacao").Value
        End If

        GoTo ErrorHandler

ErrorResume:
        CR_f76GetNomeTabSal = ""
        Resume ErrorHandler

ErrorHandler:
        If (Not rs Is Nothing) Then
            rs.Close()
        End If
        rs = Nothing
        Exit Function
    End Function
    ''' <summary>
    ''' Same three-key lookup against CES_TABREF_HEADER, with pCodTab matched on CodTabelaRef.
    ''' </summary>
    Public Function CR_f76GetNomeTabSalRef(ByVal pEmp As String, ByVal pCodGrupo As String, ByVal pCodTab As String) _
                    As String
        On Error GoTo ErrorResume

        Dim SQL As String
        Dim rs As ADODB.Recordset

        SQL = "SELECT Denominacao FROM CES_TABREF_HEADER "

        SQL = SQL & " WHERE CodEmpresa = '" & Replace(pEmp, "'", "''") & "'"
        SQL = SQL & " AND CodGrupo = '" & Replace(pCodGrupo, "'", "''") & "'"
        SQL = SQL & " AND CodTabelaRef = '" & Replace(pCodTab, "'", "''") & "'"

        rs = CR77LibLogin.HSIS.BDConexao.Execute(SQL)

        If rs.EOF Then
            CR_f76GetNomeTabSalRef = ""
        Else
            CR_f76GetNomeTabSalRef = rs("Denominacao").Value
        End If

        GoTo ErrorHandler

ErrorResume:
        CR_f76GetNomeTabSalRef = ""
        Resume ErrorHandler

ErrorHandler:
        If (Not rs Is Nothing) Then
            rs.Close()
        End If
        rs = Nothing
        Exit Function
    End Function
    ''' <summary>
    ''' Reads bcoNroAgenciaDigito from the BANCO_AGENCIA row whose bcoCodBancoAgencia is pCodBanco;
    ''' errors are reported and give "".
    ''' </summary>
    Public Function CR_f76GetNroAgencia(pCodBanco As String) As String
        On Error GoTo ErrorResume

        Dim SQL As String
        Dim rs As ADODB.Recordset
        CR_f76GetNroAgencia = ""

        SQL = "SELECT bcoNroAgenciaDigito FROM BANCO_AGENCIA"

        SQL = SQL & " WHERE bcoCodBancoAgencia='" & Replace(pCodBanco, "'", "''") & "'"

        rs = CR77LibLogin.HSIS.BDConexao.Execute(SQL)

        If Not rs.EOF Then
            ' A null column keeps the "" default instead of being assigned to the string result.
            If Not IsDBNull(rs("bcoNroAgenciaDigito").Value) Then
                CR_f76GetNroAgencia = rs("bcoNroAgenciaDigito").Value
            End If
        End If

ErrorHandler:
        If (Not rs Is Nothing) Then
            rs.Close()
        End If
        rs = Nothing
        Exit Function
ErrorResume:
        CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Bancos: Nro. Agencia", 0)
        CR_f76GetNroAgencia = ""
        Resume ErrorHandler
    End Function
    ''' <summary>
    ''' Same BANCO_AGENCIA row as CR_f76GetNroAgencia, returning bcoCodBanco as text, or "" when
    ''' missing, null or on error.
    ''' </summary>
    Public Function CR_f76GetNroBanco(pCodBanco As String) As String
        On Error GoTo ErrorResume

        Dim SQL As String
        Dim rs As ADODB.Recordset
        CR_f76GetNroBanco = ""

        SQL = "SELECT bcoCodBanco FROM BANCO_AGENCIA"

        SQL = SQL & " WHERE bcoCodBancoAgencia='" & Replace(pCodBanco, "'", "''") & "'"

        rs = CR77LibLogin.HSIS.BDConexao.Execute(SQL)

        If Not rs.EOF Then
            If Not IsDBNull(rs("bcoCodBanco").Value) Then
                CR_f76GetNroBanco = "" & rs("bcoCodBanco").Value
            End If
        End If

ErrorHandler:
        If (Not rs Is Nothing) Then
            rs.Close()
        End If
        rs = Nothing
        Exit Function
ErrorResume:
        CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Bancos: Tipo de Banco", 0)
        CR_f76GetNroBanco = ""
        Resume ErrorHandler
    End Function
    ''' <summary>
    ''' Like CR_f76GetNroBanco, but only rows with bcoHabilitado 0 or null qualify, so a row with
    ''' bcoHabilitado 1 returns "" exactly as if the code did not exist.
    ''' </summary>
    Public Function CR_f76GetNroBancoAtivo(pCodBanco As String) As String
        On Error GoTo ErrorResume

        Dim SQL As String
        Dim rs As ADODB.Recordset
        CR_f76GetNroBancoAtivo = ""

        SQL = "SELECT bcoCodBanco FROM BANCO_AGENCIA"

        SQL = SQL & " WHERE bcoCodBancoAgencia='" & Replace(pCodBanco, "'", "''") & "'"
        ' The Is Null branch keeps rows with an unset bcoHabilitado in the result.
        SQL = SQL & " AND (bcoHabilitado = 0 OR bcoHabilitado Is Null)"
        rs = CR77LibLogin.HSIS.BDConexao.Execute(SQL)

        If Not rs.EOF Then
            If Not IsDBNull(rs("bcoCodBanco").Value) Then
                CR_f76GetNroBancoAtivo = "" & rs("bcoCodBanco").Value
            End If
        End If

ErrorHandler:
        If (Not rs Is Nothing) Then
            rs.Close()
        End If
        rs = Nothing
        Exit Function
ErrorResume:
        CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Bancos: Tipo de Banco", 0)
        CR_f76GetNroBancoAtivo = ""
        Resume ErrorHandler
    End Function
    ''' <summary>
    ''' Finds a salary in RGL_HISTORICO_SALARIAL in two steps: first an entry dated exactly
    ''' pDataDissidio with motive pCodHistDissidio; failing that, the earliest entry with motive
    ''' pCodHistAdmissao dated from pDataDissidio up to, but not including, pDataProxDissidio.
    ''' rSalario carries the value and the return is False only after an error.
    ''' </summary>
    Public Function CR_f76GetSalarioDoHistorico(pCodPessoa As Integer, _
                                                pCodHistDissidio As String, _
                                                pDataDissidio As String, _
                                                pCodHistAdmissao As String, _
                                                pDataProxDissidio As String, _
                                                ByRef rSalario As Double) As Boolean
        On Error GoTo ErrorResume

        Dim SQL As String
        Dim rs As ADODB.Recordset

        SQL = "SELECT ValorSalario"

        CR_f76GetSalarioDoHistorico = False
        rSalario = 0

        SQL = SQL & " FROM RGL_HISTORICO_SALARIAL"

        SQL = SQL & " WHERE CodPessoa = " & pCodPessoa
        ' Dates are rendered by CR_FormatData for the database kind held in mvarTipoBanco, while
        ' pCodPessoa is appended as an unquoted number.
        SQL = SQL & " AND DataAlteracao = " & CR77Lib.oLib.CR_FormatData(pDataDissidio, mvarTipoBanco)
        SQL = SQL & " AND CodMotivo = '" & Replace(pCodHistDissidio, "'", "''") & "'"

        rs = CR77LibLogin.HSIS.BDConexao.Execute(SQL)

        If Not rs.EOF Then
            rSalario = CR77Lib.oLib.CR_fFormataValor(rs("ValorSalario").Value)
            CR_f76GetSalarioDoHistorico = True
        Else
            SQL = "SELECT ValorSalario"

            SQL = SQL & " FROM RGL_HISTORICO_SALARIAL"

            SQL = SQL & " WHERE CodPessoa = " & pCodPessoa
            ' The range is half-open, so an entry dated exactly pDataProxDissidio is left out.
            SQL = SQL & " AND DataAlteracao >= " & CR77Lib.oLib.CR_FormatData(pDataDissidio, mvarTipoBanco)
            SQL = SQL & " AND DataAlteracao < " & CR77Lib.oLib.CR_FormatData(pDataProxDissidio, mvarTipoBanco)
            SQL = SQL & " AND CodMotivo = '" & Replace(pCodHistAdmissao, "'", "''") & "'"
            ' Ascending order puts the earliest matching entry first, and only that row is read.
            SQL = SQL & " ORDER BY DataAlteracao ASC"

            ' The first recordset is closed before rs is reused, since cleanup closes only the one
            ' rs holds at the end.
            rs.Close()
            rs = Nothing
            rs = CR77LibLogin.HSIS.BDConexao.Execute(SQL)

            If Not rs.EOF Then
                rSalario = CR77Lib.oLib.CR_fFormataValor(rs("ValorSalario").Value)
            End If
            ' True is returned even when this second query finds nothing, leaving rSalario at 0;
            ' callers must check rSalario too.
            CR_f76GetSalarioDoHistorico = True
        End If

        GoTo ErrorHandler

ErrorResume:
        CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, _
                                   "Busca Histórico Salarial do Coloaborador", 0)
        rSalario = 0
        CR_f76GetSalarioDoHistorico = False
        Resume ErrorHandler

ErrorHandler:
        If (Not rs Is Nothing) Then
            rs.Close()
        End If
        rs = Nothing
        Exit Function
    End Function
    ''' <summary>
    ''' Returns pffValorSalario from PESSOA_FIS_FUNC for the person, or -1 when no row exists or on
    ''' error, so -1 differs from a stored salary of 0.
    ''' </summary>
    Public Function CR_f77GetSalario(pCodPessoa As Integer) As Double
        On Error GoTo ErrorResume

        Dim SQL As String
        Dim rs As ADODB.Recordset

        SQL = "SELECT pffValorSalario"

        CR_f77GetSalario = -1

        SQL = SQL & " FROM PESSOA_FIS_FUNC"

        SQL = SQL & " WHERE pffCodPessoa = " & pCodPessoa

        rs = CR77LibLogin.HSIS.BDConexao.Execute(SQL)

        If Not rs.EOF Then
            CR_f77GetSalario = rs("pffValorSalario").Value
        End If

        GoTo ErrorHandler

ErrorResume:
        CR_f77GetSalario = -1
        CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "CR_f77GetSalario", 0)
        Resume ErrorHandler

ErrorHandler:
        If (Not rs Is Nothing) Then
            rs.Close()
        End If
        rs = Nothing
        Exit Function
    End Function
    ''' <summary>
    ''' Returns bcoTipoBancoAgencia as a Short: 0 when no row matches and -1 after an error, which
    ''' is also reported.
    ''' </summary>
    Public Function CR_f76GetTipoBanco(pCodBanco As String) As Short
        On Error GoTo ErrorResume

        Dim SQL As String
        Dim rs As ADODB.Recordset
        CR_f76GetTipoBanco = 0

        SQL = "SELECT bcoTipoBancoAgencia FROM BANCO_AGENCIA"

        SQL = SQL & " WHERE bcoCodBancoAgencia='" & Replace(pCodBanco, "'", "''") & "'"

        rs = CR77LibLogin.HSIS.BDConexao.Execute(SQL)

        If Not rs.EOF Then
            CR_f76GetTipoBanco = rs("bcoTipoBancoAgencia").Value
        End If

ErrorHandler:
        If (Not rs Is Nothing) Then
            rs.Close()
        End If
        rs = Nothing
        Exit Function
ErrorResume:
        CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Bancos: Tipo de Banco", 0)
        CR_f76GetTipoBanco = -1
        Resume ErrorHandler
    End Function
    ''' <summary>
    ''' Same as CR_f76GetTipoBanco but restricted to rows with bcoHabilitado 0 or null, so a
    ''' disabled row gives 0 like a missing code.
    ''' </summary>
    Public Function CR_f76GetTipoBancoAtivo(pCodBanco As String) As Short
        On Error GoTo ErrorResume

        Dim SQL As String
        Dim rs As ADODB.Recordset
        CR_f76GetTipoBancoAtivo = 0

        SQL = "SELECT bcoTipoBancoAgencia FROM BANCO_AGENCIA"

        SQL = SQL & " WHERE bcoCodBancoAgencia='" & Replace(pCodBanco, "'", "''") & "'"
        SQL = SQL & " AND (bcoHabilitado = 0 OR bcoHabilitado Is Null)"

        rs = CR77LibLogin.HSIS.BDConexao.Execute(SQL)

        If Not rs.EOF Then
            CR_f76GetTipoBancoAtivo = rs("bcoTipoBancoAgencia").Value
        End If

ErrorHandler:
        If (Not rs Is Nothing) Then
            rs.Close()
        End If
        rs = Nothing
        Exit Function
ErrorResume:
        CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Bancos: Tipo de Banco Ativos", 0)
        CR_f76GetTipoBancoAtivo = -1
        Resume ErrorHandler
    End Function
#End Region
End Class
