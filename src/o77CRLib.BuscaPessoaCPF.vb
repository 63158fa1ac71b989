Imports VB = Microsoft.VisualBasic
Imports VB6 = VBLibrary.VB6Methods
Imports VB6Array = VBLibrary.VB6ArrayMethods
Imports VB6File = VBLibrary.VB6FileSystemMethods


Partial Friend Class o77CRLib

    '--------------------------------------------------
    'Numero de dias trabalhados pelo intermitente na competencia (AAAAMM)
    Function CR_f77NroDiasTrabInterm(ByVal pCodCpf As String, ByVal lCompet As Integer) As Short
        ' Counts the distinct days of competence lCompet (AAAAMM) covered by intermittent contract
        ' records of any person code tied to the CPF. It returns 0 when no code is found or on
        ' error.
        Dim rs As ADODB.Recordset = Nothing
        Dim lCodPessoa As Integer
        ' Slots 1 to 31 are day flags and slot 0 is never read. Because a day is flagged rather
        ' than added, a day covered by several records or person codes is counted once.
        Dim lDias(31) As Short
        Dim lSQL As String = ""
        Dim lInd As Short
        Dim lRet As Short
        Dim lDiaIni As Short
        Dim lDiaFim As Short
        Dim lCodigos() As String
        Dim lIdx As Short
        Dim lTotDias As Short
        Dim lListaCodPessoa As String = ""
        On Error GoTo L1
        CR_f77NroDiasTrabInterm = 0
        For lInd = 1 To 31
            lDias(lInd) = 0
        Next
        Dim lUltDia As Short
        Dim lMes As Short
        ' The competence is split by position. For example, 202402 gives year 2024 from the first
        ' four characters and month 2 from the last two, so the value must have exactly six
        ' digits.
        Dim lAno As Short = CShort(Left(CStr(lCompet), 4))
        lMes = CShort(Right(CStr(lCompet), 2))
        ' lDtIni and lDtFim bound the month as dd/mm/yyyy text. For 202402 they are 01/02/2024 and
        ' the month's last day as returned by CR_fUltimoDiaMes.
        Dim lDtIni As String = VB6.Format6("01/" & VB6.Format6(lMes, "0#") & "/" & CStr(lAno), "dd/mm/yyyy")
        lUltDia = CR77Lib.oLib.CR_fUltimoDiaMes(lMes, lAno)
        Dim lDtFim As String = VB6.Format6(CStr(lUltDia) & "/" & VB6.Format6(lMes, "0#") & "/" & CStr(lAno), "dd/mm/yyyy")
        ' A return of 1 is read as a single code in lCodPessoa, and any other non-zero return as a
        ' comma-separated list in lListaCodPessoa. A return of 0 skips the whole count.
        lRet = CR77Lib.oModObj.CR_f77BuscaCodPessoaAtivaPeloCPF(pCodCpf, lCodPessoa, lListaCodPessoa)
        If lRet <> 0 Then
            If lRet = 1 Then
                ReDim lCodigos(0)
                lCodigos(0) = CStr(lCodPessoa)
            Else
                lCodigos = VB6.Split6(lListaCodPessoa, ",")
            End If
            ' Each person code runs its own query, and all of them write into the same lDias
            ' array.
            For lIdx = 0 To VB6Array.UBound6(lCodigos, 1)
                lSQL = "SELECT * FROM RGL_HIST_CONV_INTERM"
                lSQL = lSQL & " WHERE hciCodPessoa = " & CInt(lCodigos(lIdx))
                ' These two conditions select every record whose period overlaps the month at all,
                ' including periods that start before it or end after it.
                lSQL = lSQL & " AND hciDataInicio <= " & CR77Lib.oLib.CR_FormatData(lDtFim, CR77LibLogin.HSIS.BDClasse)
                lSQL = lSQL & " AND hciDataFinal >= " & CR77Lib.oLib.CR_FormatData(lDtIni, CR77LibLogin.HSIS.BDClasse)
                lSQL = lSQL & " ORDER BY hciCodConv ASC"
                ' The recordset from the previous code is closed before it is replaced, so only
                ' one stays open at a time.
                If Not (rs Is Nothing) Then
                    rs.Close()
                    rs = Nothing
                End If
                rs = CR77LibLogin.HSIS.BDConexao.Execute(lSQL)
                If Not rs.EOF Then
                    Do While Not rs.EOF
                        ' Record dates are clipped to the month. Dates are compared as yyyy/mm/dd
                        ' strings, so text order matches date order. For example, a record from
                        ' 20/01/2024 to 10/02/2024 in competence 202402 gives lDiaIni 1 and
                        ' lDiaFim 10.
                        If VB6.Format6(rs.Fields("hciDataInicio").Value, "yyyy/mm/dd") < VB6.Format6(lDtIni, "yyyy/mm/dd") Then
                            lDiaIni = 1
                        Else
                            lDiaIni = Day(CDate(rs.Fields("hciDataInicio").Value))
                        End If
                        If VB6.Format6(rs.Fields("hciDataFinal").Value, "yyyy/mm/dd") > VB6.Format6(lDtFim, "yyyy/mm/dd") Then
                            lDiaFim = CR77Lib.oLib.CR_fUltimoDiaMes(Month(CDate(lDtFim)), Year(CDate(lDtFim)))
                        Else
                            lDiaFim = Day(CDate(rs.Fields("hciDataFinal").Value))
                        End If
                        ' Marks every day from lDiaIni to lDiaFim inclusive.
                        For lInd = lDiaIni To lDiaFim
                            lDias(lInd) = 1
                        Next
                        rs.MoveNext()
                    Loop
                End If
            Next
            ' The total is the number of flagged slots, at most 31.
            lTotDias = 0
            For lInd = 1 To 31
                If lDias(lInd) = 1 Then
                    lTotDias = lTotDias + 1
                End If
            Next
            CR_f77NroDiasTrabInterm = lTotDias
        End If
' This block is reached both after normal completion and through Resume L0 from the error handler.
L0:
        If Not (rs Is Nothing) Then
            rs.Close()
        End If
        rs = Nothing
        lSQL = ""
        Exit Function
' The error is passed to CR_TrataErros, the result becomes 0, and execution resumes at L0 to close
' the recordset.
L1:
        lRet = CR77Lib.oErr.CR_TrataErros(Err().Number, ErrorToString(), 0, "Verifica TipoPessoa Folha")
        CR_f77NroDiasTrabInterm = 0
        Resume L0
    End Function

    '--------------------------------------------------
    'Lista dos dias trabalhados pelo intermitente na competencia (AAAAMM), separados por virgula
    Function CR_f77ListaDiasTrabInterm(ByVal pCodCpf As String, ByVal lCompet As Integer) As String
        ' Uses the same day-marking logic as CR_f77NroDiasTrabInterm but returns the flagged day
        ' numbers as comma-separated text instead of a count.
        Dim rs As ADODB.Recordset = Nothing
        Dim lCodPessoa As Integer
        Dim lDias(31) As Short
        Dim lSQL As String = ""
        Dim lInd As Short
        Dim lRet As Short
        Dim lDiaIni As Short
        Dim lDiaFim As Short
        Dim lCodigos() As String
        Dim lIdx As Short
        Dim lTotDias As Short
        Dim lListaCodPessoa As String = ""
        Dim lUltDia As Short
        Dim lMes As Short
        Dim lAno As Short
        Dim lDtIni As String
        Dim lDtFim As String
        Dim lListaDias As String = ""
        On Error GoTo L1
        ' The result starts as "0". It stays "0" when the CPF resolves to no person code and is
        ' also set to "0" on error.
        CR_f77ListaDiasTrabInterm = CStr(0)
        For lInd = 1 To 31
            lDias(lInd) = 0
        Next
        lAno = CShort(Left(CStr(lCompet), 4))
        lMes = CShort(Right(CStr(lCompet), 2))
        lDtIni = VB6.Format6("01/" & VB6.Format6(lMes, "0#") & "/" & CStr(lAno), "dd/mm/yyyy")
        lUltDia = CR77Lib.oLib.CR_fUltimoDiaMes(lMes, lAno)
        lDtFim = VB6.Format6(CStr(lUltDia) & "/" & VB6.Format6(lMes, "0#") & "/" & CStr(lAno), "dd/mm/yyyy")
        lRet = CR77Lib.oModObj.CR_f77BuscaCodPessoaAtivaPeloCPF(pCodCpf, lCodPessoa, lListaCodPessoa)
        If lRet <> 0 Then
            If lRet = 1 Then
                ReDim lCodigos(0)
                lCodigos(0) = CStr(lCodPessoa)
            Else
                lCodigos = VB6.Split6(lListaCodPessoa, ",")
            End If
            For lIdx = 0 To VB6Array.UBound6(lCodigos, 1)
                lSQL = "SELECT * FROM RGL_HIST_CONV_INTERM"
                lSQL = lSQL & " WHERE hciCodPessoa = " & CInt(lCodigos(lIdx))
                lSQL = lSQL & " AND hciDataInicio <= " & CR77Lib.oLib.CR_FormatData(lDtFim, CR77LibLogin.HSIS.BDClasse)
                lSQL = lSQL & " AND hciDataFinal >= " & CR77Lib.oLib.CR_FormatData(lDtIni, CR77LibLogin.HSIS.BDClasse)
                lSQL = lSQL & " ORDER BY hciCodConv ASC"
                If Not (rs Is Nothing) Then
                    rs.Close()
                    rs = Nothing
                End If
                rs = CR77LibLogin.HSIS.BDConexao.Execute(lSQL)
                If Not rs.EOF Then
                    Do While Not rs.EOF
                        If VB6.Format6(rs.Fields("hciDataInicio").Value, "yyyy/mm/dd") < VB6.Format6(lDtIni, "yyyy/mm/dd") Then
                            lDiaIni = 1
                        Else
                            lDiaIni = Day(CDate(rs.Fields("hciDataInicio").Value))
                        End If
                        If VB6.Format6(rs.Fields("hciDataFinal").Value, "yyyy/mm/dd") > VB6.Format6(lDtFim, "yyyy/mm/dd") Then
                            lDiaFim = CR77Lib.oLib.CR_fUltimoDiaMes(Month(CDate(lDtFim)), Year(CDate(lDtFim)))
                        Else
                            lDiaFim = Day(CDate(rs.Fields("hciDataFinal").Value))
                        End If
                        For lInd = lDiaIni To lDiaFim
                            lDias(lInd) = 1
                        Next
                        rs.MoveNext()
                    Loop
                End If
            Next
            lTotDias = 0
            ' Walks the days in ascending order. Flags on days 3, 4 and 10 build "3,4,10," before
            ' the trailing comma is removed.
            For lInd = 1 To 31
                If lDias(lInd) = 1 Then
                    lTotDias = lTotDias + 1
                    lListaDias = lListaDias & CStr(lInd) & ","
                End If
            Next
            ' Drops the trailing comma only when at least one day was flagged. When no day was
            ' flagged, the result becomes the empty list instead of "0".
            If lListaDias.Length > 0 Then
                lListaDias = Left(lListaDias, lListaDias.Length - 1)
            End If
            CR_f77ListaDiasTrabInterm = lListaDias
        End If
L0:
        If Not (rs Is Nothing) Then
            rs.Close()
        End If
        rs = Nothing
        lSQL = ""
        Exit Function
L1:
        lRet = CR77Lib.oErr.CR_TrataErros(Err().Number, ErrorToString(), 0, "Verifica TipoPessoa Folha")
        CR_f77ListaDiasTrabInterm = CStr(0)
        Resume L0
    End Function

    '--------------------------------------------------
    'Busca Codigo de Pessoa Ativa com ficha financeira na empresa
    Function CR_f77BuscaCodPessoaAtivaFFPeloCPF(ByVal pCPFNumeroDigito As String, ByVal pSqlMV As String, ByRef pCodPessoa As Integer, ByRef pListaCodPessoa As String) As Short
        ' Resolves a CPF to person codes that have a registration in the login company and at
        ' least one FICHAFINANC_HEADER row. It returns 0 for none, 1 for one code and 2 for
        ' several, with pListaCodPessoa holding the codes.
        On Error GoTo L1
        Dim rs As ADODB.Recordset
        Dim lSQL As String = " FROM PESSOA_FISICA,  MATRICULA_EXTERNA, FICHAFINANC_HEADER "
        Dim lComando As String = ""
        Dim lQtde As Integer = 0

        pCodPessoa = 0
        pListaCodPessoa = ""
        ' Doubling single quotes keeps a quote inside the CPF from ending the SQL literal.
        lSQL = lSQL & "  WHERE pfiCPFNumeroDigito = '" & Replace(pCPFNumeroDigito, "'", "''") & "'"
        lSQL = lSQL & " AND mteCodPessoa=pfiCodPessoa"
        lSQL = lSQL & " and mteCodEmpresa = '" & CR77LibLogin.HSIS.CodEmpresa & "'"
        lSQL = lSQL & " AND pfiCodPessoa = fihCodPessoa"
        ' pSqlMV is appended unchanged after the last condition. It must therefore begin with its
        ' own connector, such as AND, or be empty.
        lSQL = lSQL & pSqlMV
        'Verifica se encontra mais de um registro
        lComando = "SELECT COUNT(1) AS TotReg" & lSQL
        rs = CR77LibLogin.HSIS.BDConexao.Execute(lComando)
        ' Prefixing 0 turns a Null count into 0 before Val converts it.
        Select Case Val(0 & rs.Fields("TotReg").Value)
            Case 0
                CR_f77BuscaCodPessoaAtivaFFPeloCPF = 0
                pCodPessoa = 0
            ' COUNT counts joined rows, not people, so one person with several FICHAFINANC_HEADER
            ' rows also lands here. DISTINCT then lists each code once, highest first, and
            ' pCodPessoa keeps that highest code.
            Case Is > 1
                CR_f77BuscaCodPessoaAtivaFFPeloCPF = 2
                lComando = "SELECT DISTINCT pfiCodPessoa" & lSQL
                lComando = lComando & " ORDER BY pfiCodPessoa DESC"
                rs = CR77LibLogin.HSIS.BDConexao.Execute(lComando)
                If Not rs.EOF Then
                    pCodPessoa = rs.Fields("pfiCodPessoa").Value
                    pListaCodPessoa = rs.Fields("pfiCodPessoa").Value
                    lQtde = lQtde + 1
                    rs.MoveNext()
                    Do While Not rs.EOF
                        pListaCodPessoa = pListaCodPessoa & ","
                        pListaCodPessoa = pListaCodPessoa & rs.Fields("pfiCodPessoa").Value
                        rs.MoveNext()
                        lQtde = lQtde + 1
                    Loop
                    ' If DISTINCT returned only one code, the several rows all belonged to one
                    ' person, so the result is corrected to 1. For example, a COUNT of 3 with one
                    ' DISTINCT code returns 1.
                    If lQtde = 1 Then
                        CR_f77BuscaCodPessoaAtivaFFPeloCPF = 1
                    End If
                End If
            ' A count of exactly 1 falls here. The code is read without DISTINCT because only one
            ' row exists.
            Case Else
                'Apenas um registro
                lComando = "SELECT pfiCodPessoa" & lSQL
                rs = CR77LibLogin.HSIS.BDConexao.Execute(lComando)
                If Not rs.EOF Then
                    CR_f77BuscaCodPessoaAtivaFFPeloCPF = 1
                    pCodPessoa = rs.Fields("pfiCodPessoa").Value
                    pListaCodPessoa = rs.Fields("pfiCodPessoa").Value
                End If
        End Select

L0:
        If Not (rs Is Nothing) Then
            rs.Close()
        End If
        rs = Nothing
        Exit Function
L1:
        ' On error the function returns 0 and clears pCodPessoa. pListaCodPessoa keeps whatever
        ' was built before the failure.
        CR77Lib.oErr.CR_TrataErros(Err().Number, ErrorToString(), 0, "CR_f77BuscaCodPessoaAtivaFFPeloCPF")
        CR_f77BuscaCodPessoaAtivaFFPeloCPF = 0
        pCodPessoa = 0
        Resume L0
    End Function

    '--------------------------------------------------
    'Verifica se consta a matricula do colaborador em uma Empresa/Filial no periodo informado
    'Retorno: 1 = Existe - 0 nao existe
    Function CR_f77SeExisteColabEmpFilLotCargo(ByVal pCodEmp As String, ByVal pNroFilial As Short, ByVal pCodLotacao As String, ByVal pCodCargo As String, ByVal pDataInicial As Object, ByVal pDataFinal As Object) As Short
        ' Returns 1 when the company, branch, department and position combination has an active
        ' non-candidate registration. Otherwise it checks whether a history record covers the
        ' given period, and returns 0 when neither applies.
        Dim rs As ADODB.Recordset = Nothing
        Dim lSQL As String = ""
        On Error GoTo L1
        CR_f77SeExisteColabEmpFilLotCargo = 0
        'Todos os colaboradores ativos nas Empresas/Filial/Lotacao e Cargo
        lSQL = "SELECT mteCodPessoa FROM MATRICULA_EXTERNA, PESSOA_FUNC, PESSOA_FIS_FUNC "
        lSQL = lSQL & " WHERE mteCodEmpresa = '" & Replace(pCodEmp, "'", "''") & "'"
        lSQL = lSQL & " AND mteNroFilial = " & pNroFilial
        lSQL = lSQL & " AND mteCodPessoa = pfuCodPessoa"
        lSQL = lSQL & " AND mteCodPessoa = pffCodPessoa"
        lSQL = lSQL & " AND pfuCodLotacao = '" & Replace(pCodLotacao, "'", "''") & "'"
        lSQL = lSQL & " AND pffCodCargo = '" & Replace(pCodCargo, "'", "''") & "'"
        ' Registrations whose latest status is '3' and candidate records are excluded from the
        ' active check.
        lSQL = lSQL & " AND mteUltSituacao <> '3'"
        lSQL = lSQL & " AND mteCandidato = 0"
        rs = CR77LibLogin.HSIS.BDConexao.Execute(lSQL)
        If Not rs.EOF Then
            CR_f77SeExisteColabEmpFilLotCargo = 1
        Else
            'Todas as matriculas inativas
            lSQL = "SELECT * FROM HIST_MULT_AMB_TRAB "
            lSQL = lSQL & " WHERE CodEmpresa =  '" & Replace(pCodEmp, "'", "''") & "'"
            lSQL = lSQL & " AND NroFilial = " & pNroFilial
            lSQL = lSQL & " AND CodLotacao = '" & Replace(pCodLotacao, "'", "''") & "'"
            lSQL = lSQL & " AND CodCargo = '" & Replace(pCodCargo, "'", "''") & "'"
            ' A history row matches only if it covers the whole period. It must start on or before
            ' pDataInicial and end on or after pDataFinal, or have no end date. A row from 01/03
            ' to 15/03 does not match the period 01/03 to 31/03.
            lSQL = lSQL & " AND HistDtInicio <= " & CR77Lib.oLib.CR_FormatData(pDataInicial, CR77LibLogin.HSIS.BDClasse)
            lSQL = lSQL & " AND (HistDtFim >= " & CR77Lib.oLib.CR_FormatData(pDataFinal, CR77LibLogin.HSIS.BDClasse)
            lSQL = lSQL & " OR HistDtFim is Null)"
            rs = CR77LibLogin.HSIS.BDConexao.Execute(lSQL)
            If Not rs.EOF Then
                CR_f77SeExisteColabEmpFilLotCargo = 1
            End If
        End If
L0:
        If Not (rs Is Nothing) Then
            rs.Close()
        End If
        rs = Nothing
        Exit Function
L1:
        ' Errors are passed to the error handler and return 0.
        CR77Lib.oErr.CR_TrataErros(Err().Number, ErrorToString(), 0, "CR_f77SeExisteColabEmpFilLotCargo")
        CR_f77SeExisteColabEmpFilLotCargo = 0
        Resume L0
    End Function

    '--------------------------------------------------
    'Busca Codigo de Pessoa Ativa acrescentado condicao maior a
    'inicio do contrato para poder carregar embasamento da admissao
    Function CR_f77BuscaCodPessoaAtivaPeloCPFAdmissao(ByVal pCPFNumeroDigito As String, ByVal pDtFimVigencia As Date, ByRef pCodPessoa As Integer) As Short
        ' Resolves a CPF to a person code whose contract started on or before pDtFimVigencia. It
        ' returns 0 for none, 1 for one and 2 for several.
        On Error GoTo L1
        Dim rs As ADODB.Recordset
        Dim lSQL As String = " FROM PESSOA_FISICA, PESSOA_FUNC"
        Dim lComando As String = ""

        pCodPessoa = 0
        lSQL = lSQL & " WHERE pfiCPFNumeroDigito = '" & Replace(pCPFNumeroDigito, "'", "''") & "'"
        lSQL = lSQL & " AND pfiCodPessoa=pfuCodPessoa"
        ' Only contracts that had started by the end of the validity date are considered.
        lSQL = lSQL & " AND pfuDtInicioContrato <= " & CR77Lib.oLib.CR_FormatData(pDtFimVigencia, CR77LibLogin.HSIS.BDClasse)
        'Verifica se encontra mais de um registro
        lComando = "SELECT COUNT(1) AS TotReg" & lSQL
        rs = CR77LibLogin.HSIS.BDConexao.Execute(lComando)
        Select Case Val(0 & rs.Fields("TotReg").Value)
            Case 0
                CR_f77BuscaCodPessoaAtivaPeloCPFAdmissao = 0
                pCodPessoa = 0
            ' With several matches, the result stays 2 even after a code is chosen. pCodPessoa
            ' takes the code with the latest contract start, and ties go to the higher code.
            Case Is > 1
                CR_f77BuscaCodPessoaAtivaPeloCPFAdmissao = 2
                lComando = "SELECT pfiCodPessoa" & lSQL
                lComando = lComando & " ORDER BY pfuDtInicioContrato DESC, pfiCodPessoa DESC"
                rs = CR77LibLogin.HSIS.BDConexao.Execute(lComando)
                If Not rs.EOF Then
                    pCodPessoa = rs.Fields("pfiCodPessoa").Value
                End If
            Case Else
                'Apenas um registro
                lComando = "SELECT pfiCodPessoa" & lSQL
                rs = CR77LibLogin.HSIS.BDConexao.Execute(lComando)
                If Not rs.EOF Then
                    CR_f77BuscaCodPessoaAtivaPeloCPFAdmissao = 1
                    pCodPessoa = rs.Fields("pfiCodPessoa").Value
                End If
        End Select

L0:
        If Not (rs Is Nothing) Then
            rs.Close()
        End If
        rs = Nothing
        Exit Function
L1:
        CR77Lib.oErr.CR_TrataErros(Err().Number, ErrorToString(), 0, "CR_f77BuscaCodPessoaAtivaPeloCPFAdmissao")
        CR_f77BuscaCodPessoaAtivaPeloCPFAdmissao = 0
        pCodPessoa = 0
        Resume L0
    End Function
    '-------------------------------------------------------------------
    Function CR_f77BuscaNomePessoaPeloCPF(ByVal pCPFNumeroDigito As String) As String
        ' Returns the full name from the first registration joined to the CPF, with no status
        ' filter. When no row exists, the result is left unassigned.
        On Error GoTo L1
        Dim rs As ADODB.Recordset
        Dim lSQL As String = " FROM PESSOA_FISICA, MATRICULA_EXTERNA WHERE pfiCPFNumeroDigito = '" & Replace(pCPFNumeroDigito, "'", "''") & "'"
        Dim lComando As String = ""
        lSQL = lSQL & " AND mteCodPessoa = pfiCodPessoa"
        lComando = "SELECT mteNomeExtenso" & lSQL
        rs = CR77LibLogin.HSIS.BDConexao.Execute(lComando)
        If Not rs.EOF Then
            CR_f77BuscaNomePessoaPeloCPF = rs.Fields("mteNomeExtenso").Value
        End If
L0:
        If Not (rs Is Nothing) Then
            rs.Close()
        End If
        rs = Nothing
        Exit Function
L1:
        CR77Lib.oErr.CR_TrataErros(Err().Number, ErrorToString(), 0, "CR_f77BuscaCodPessoaPeloCPF")
        CR_f77BuscaNomePessoaPeloCPF = ""
        Resume L0
    End Function
    '-------------------------------------------------------------------
    Function CR_f77BuscaNomePessoaAtivaPeloCPF(ByVal pCPFNumeroDigito As String) As String
        ' Behaves like CR_f77BuscaNomePessoaPeloCPF but ignores registrations whose latest status
        ' is '3'.
        On Error GoTo L1
        Dim rs As ADODB.Recordset
        Dim lSQL As String = " FROM PESSOA_FISICA, MATRICULA_EXTERNA WHERE pfiCPFNumeroDigito = '" & Replace(pCPFNumeroDigito, "'", "''") & "'"
        Dim lComando As String = ""
        lSQL = lSQL & " AND mteCodPessoa = pfiCodPessoa"
        lSQL = lSQL & " AND mteUltSituacao <> '3'"
        lComando = "SELECT mteNomeExtenso" & lSQL
        rs = CR77LibLogin.HSIS.BDConexao.Execute(lComando)
        If Not rs.EOF Then
            CR_f77BuscaNomePessoaAtivaPeloCPF = rs.Fields("mteNomeExtenso").Value
        End If
L0:
        If Not (rs Is Nothing) Then
            rs.Close()
        End If
        rs = Nothing
        Exit Function
L1:
        CR77Lib.oErr.CR_TrataErros(Err().Number, ErrorToString(), 0, "CR_f77BuscaCodPessoaAtivaPeloCPF")
        CR_f77BuscaNomePessoaAtivaPeloCPF = ""
        Resume L0
    End Function

    '--------------------------------------------------
    Function CR_f77BuscaComplementoCAGED(ByVal CodPessoa As Integer, ByRef pSegDesemprego As Short, ByRef pDtRegistro As String) As Boolean
        ' Reads two CAGED fields for a person code into the ByRef outputs. It returns True when
        ' the query runs, even if no row is found, and False on error.
        On Error GoTo L1

        Dim rs As ADODB.Recordset
        Dim lMsg As Short

        Dim lSQL As String = "SELECT pffCAGEDSegDesemprego, pffCAGEDDtRegistro FROM PESSOA_FIS_FUNC WHERE pffCodPessoa = " & CodPessoa
        rs = CR77LibLogin.HSIS.BDConexao.Execute(lSQL)

        ' Both outputs are reset before the check, so a missing row leaves them at 0 and "".
        pSegDesemprego = 0
        pDtRegistro = ""
        If Not rs.EOF Then
            ' Concatenating 0 turns a Null into "0" and a stored 1 into "01", and both convert to
            ' the Short values 0 and 1.
            pSegDesemprego = 0 & rs.Fields("pffCAGEDSegDesemprego").Value
            pDtRegistro = "" & rs.Fields("pffCAGEDDtRegistro").Value
        End If

        CR_f77BuscaComplementoCAGED = True

L0:
        If Not (rs Is Nothing) Then
            rs.Close()
        End If
        rs = Nothing
        Exit Function
L1:
        ' Unlike the other functions here, errors go to CR_ExibeErros rather than CR_TrataErros.
        lMsg = CR77Lib.oErr.CR_ExibeErros(Err().Number, Err().Description, 16, "Busca Complemento CAGED", 0)
        CR_f77BuscaComplementoCAGED = False
        Resume L0

    End Function

    Function CR_f77BuscaCPF(ByVal CodPessoa As Integer) As String
        ' Returns the CPF stored for a person code, or "" when no row exists.
        Dim rs As ADODB.Recordset
        Dim lSQL As String
        lSQL = ""
        On Error GoTo L1

        lSQL = "SELECT pfiCPFNumeroDigito FROM PESSOA_FISICA WHERE pfiCodPessoa = " & CodPessoa
        rs = CR77LibLogin.HSIS.BDConexao.Execute(lSQL)
        If (Not rs.EOF) Then
            CR_f77BuscaCPF = rs.Fields("pfiCPFNumeroDigito").Value
        Else
            CR_f77BuscaCPF = ""
        End If
        lSQL = ""

L0:
        If Not (rs Is Nothing) Then
            rs.Close()
        End If
        rs = Nothing
        Exit Function
L1:
        ' On error the result is a message text that includes the error description, and no error
        ' routine is called. Callers cannot tell this text apart from a CPF by its type.
        CR_f77BuscaCPF = "Falha ao recuperar o CPF: " & ErrorToString()
        Resume L0
    End Function

    Function CR_f77BuscaEmail(ByVal CodPessoa As Integer) As String
        ' Returns the email stored for a person code, or "" when no row is found or on error.
        Dim rs As ADODB.Recordset
        Dim lSQL As String
        lSQL = ""
        On Error GoTo L1

        lSQL = "SELECT pesemail FROM pessoa_pess WHERE pesCodPessoa = " & CodPessoa
        rs = CR77LibLogin.HSIS.BDConexao.Execute(lSQL)
        If (Not rs.EOF) Then
            CR_f77BuscaEmail = rs.Fields("pesEmail").Value
        Else
            CR_f77BuscaEmail = ""
        End If
        lSQL = ""

L0:
        If Not (rs Is Nothing) Then
            rs.Close()
        End If
        rs = Nothing
        Exit Function
L1:
        CR77Lib.oErr.CR_TrataErros(Err().Number, ErrorToString(), 0, "Busca Email")
        CR_f77BuscaEmail = ""
        Resume L0
    End Function

End Class
