' Provides lookups and checks used around the ESO_ tables. ESO_ContaReg and fBuscaRetorno5000
' query the database through HSIS.BDConexao. The first builds a filtered count that oSQL.CR_Traduz
' must translate before it runs, and the second checks whether a receipt number is already stored
' in the table chosen by an S-5xxx type. The two CR_f77GetUFeSocial functions convert between
' two-letter state codes and an index from 0 to 26 using one shared order, so that order must be
' changed in both together. fGetDescRotina and pAnaliseTempo stand alone: one maps routine numbers
' to labels, the other rates throughput in a message box.
Imports VBLibrary.VB6Methods

Partial Module CR77Lib

    ''' <summary>
    ''' Returns how many rows of pTabela carry the given generation date, generation time and
    ''' company; with pTpAmb "1", rows with Exportado equal to "S" are left out. Example: 3 matching
    ''' rows, 1 of them exported, give 3 for the default pTpAmb and 2 for "1". Returns 0 when the
    ''' query cannot be translated or nothing is found.
    ''' </summary>
    Public Function ESO_ContaReg(pDataGera As String, pHoraGera As String, pEmp As String, pTabela As String, _
                                 Optional pTpAmb As String = "") As Integer
        Dim SQL As String = ""
        Dim rsTmp As ADODB.Recordset
        Dim vlQtdeReg As Integer = 0
        ' Preset so that every early exit, including the translation failure path, returns 0.
        ESO_ContaReg = 0

        '---------------------------------------------------------------------------------------------------------------------------------
        '-- DEFINI????O DOS FILTROS
        '---------------------------------------------------------------------------------------------------------------------------------
        SQL = SQL & " SELECT count(*) as registros FROM " & pTabela
        ' The filter is written in the notation that oSQL.CR_Traduz accepts; only its output,
        ' CR_SQLGerado, is sent to the connection, so this raw text is never executed as it
        ' stands.
        SQL = SQL & " WHERE DataGeracao = @" & pDataGera
        SQL = SQL & " AND HoraGeracao = $[" & pHoraGera & "]"
        SQL = SQL & " AND CodEmpresa = $[" & pEmp & "]"
        ' Any pTpAmb other than "1", including the default, counts rows whatever their export
        ' state.
        If pTpAmb = "1" Then
            SQL = SQL & " AND Exportado <> $[S]"
        End If

        '--- EXECUTA O SELECT
        If oSQL.CR_Traduz(SQL, False) Then
            ' Runs only when translation succeeded; otherwise error 1019 is shown with the
            ' translator's message and generated text, and the function leaves before rsTmp is
            ' touched.
            rsTmp = HSIS.BDConexao.Execute(oSQL.CR_SQLGerado)
        Else
            '-- TRATAMENTO DE ERROS
            oErr.CR_ExibeErros(1019, _
                                 oSQL.CR_MsgErro & vbNewLine & _
                                 oSQL.CR_SQLGerado, 16, "Método: MontaSet", 0)
            Exit Function
        End If

        ' A count query yields a single row, so this guard matters only if the provider returns
        ' none; vlQtdeReg then stays 0.
        If Not rsTmp.EOF Then
            vlQtdeReg = rsTmp.Fields("registros").Value
        End If
        ' The recordset is closed and released before the result is assigned, so no open cursor
        ' outlives the call.
        If Not rsTmp Is Nothing Then rsTmp.Close()
        rsTmp = Nothing

        ESO_ContaReg = vlQtdeReg
    End Function
    ''' <summary>
    ''' Maps a routine number to its display label; 1 to 24 have labels, and any other value, such
    ''' as 0, 25 or a negative number, gets "Reservado".
    ''' </summary>
    Public Function fGetDescRotina(pRotina As Short) As String
        Select Case pRotina
            Case 1
                fGetDescRotina = "Deficiente Físico"
            Case 2
                fGetDescRotina = "Endereço"
            Case 3
                fGetDescRotina = "Foto"
            Case 4
                fGetDescRotina = "Curso"
            Case 5
                fGetDescRotina = "Escolaridade"
            Case 6
                fGetDescRotina = "Experiência"
            Case 7
                fGetDescRotina = "Histórico Profissional"
            Case 8
                fGetDescRotina = "Divulgações e Palestras"
            Case 9
                fGetDescRotina = "Outras Experiências"
            Case 10
                fGetDescRotina = "Currículo Idiomas"
            Case 11
                fGetDescRotina = "Programação de Férias"
            Case 12
                fGetDescRotina = "Requisição de Pessoal"
            Case 13
                fGetDescRotina = "Solicitação de Movimento"
            Case 14
                fGetDescRotina = "Solicitação de Rescisão"
            Case 15
                fGetDescRotina = "Solicitação de Vaga"
            Case 16
                fGetDescRotina = "Solicitação de Alt. Salarial"
            Case 17
                fGetDescRotina = "Solicitação de Alt. Horário"
            Case 18
                fGetDescRotina = "Criação de Metas da Aval."
            Case 19
                fGetDescRotina = "Solicitação do 13º Salário"
            Case 20
                fGetDescRotina = "Inclusão de Dependente"
            Case 21
                fGetDescRotina = "Solicitações de Benefícios"
            Case 22
                fGetDescRotina = "Solicitações de Treinamento"
            Case 23
                fGetDescRotina = "Alteração Estado Civil"
            Case 24
                fGetDescRotina = "Alt. Marcações Ponto Equipe"
            Case Else
                fGetDescRotina = "Reservado"
        End Select
    End Function
    ''' <summary>
    ''' Normalises a state given either as a two-letter code in any letter case or as its index
    ''' written as text, returning the upper-case code. Examples: "sp" and "24" both give "SP". The
    ''' index must match exactly, so "05" or " 5" match nothing and yield an empty result.
    ''' </summary>
    Public Function CR_f77GetUFeSocial(pEstado As String) As String

        ' Each line tests both forms and exits on the first hit; the index order here must stay
        ' identical to the one in CR_f77GetUFeSocialX.
        If UCase(pEstado) = "AC" Or pEstado = "0" Then CR_f77GetUFeSocial = "AC" : Exit Function
        If UCase(pEstado) = "AL" Or pEstado = "1" Then CR_f77GetUFeSocial = "AL" : Exit Function
        If UCase(pEstado) = "AP" Or pEstado = "2" Then CR_f77GetUFeSocial = "AP" : Exit Function
        If UCase(pEstado) = "AM" Or pEstado = "3" Then CR_f77GetUFeSocial = "AM" : Exit Function
        If UCase(pEstado) = "BA" Or pEstado = "4" Then CR_f77GetUFeSocial = "BA" : Exit Function
        If UCase(pEstado) = "CE" Or pEstado = "5" Then CR_f77GetUFeSocial = "CE" : Exit Function
        If UCase(pEstado) = "DF" Or pEstado = "6" Then CR_f77GetUFeSocial = "DF" : Exit Function
        If UCase(pEstado) = "ES" Or pEstado = "7" Then CR_f77GetUFeSocial = "ES" : Exit Function
        If UCase(pEstado) = "GO" Or pEstado = "8" Then CR_f77GetUFeSocial = "GO" : Exit Function
        If UCase(pEstado) = "MA" Or pEstado = "9" Then CR_f77GetUFeSocial = "MA" : Exit Function
        If UCase(pEstado) = "MT" Or pEstado = "10" Then CR_f77GetUFeSocial = "MT" : Exit Function
        If UCase(pEstado) = "MS" Or pEstado = "11" Then CR_f77GetUFeSocial = "MS" : Exit Function
        If UCase(pEstado) = "MG" Or pEstado = "12" Then CR_f77GetUFeSocial = "MG" : Exit Function
        If UCase(pEstado) = "PA" Or pEstado = "13" Then CR_f77GetUFeSocial = "PA" : Exit Function
        If UCase(pEstado) = "PB" Or pEstado = "14" Then CR_f77GetUFeSocial = "PB" : Exit Function
        If UCase(pEstado) = "PR" Or pEstado = "15" Then CR_f77GetUFeSocial = "PR" : Exit Function
        If UCase(pEstado) = "PE" Or pEstado = "16" Then CR_f77GetUFeSocial = "PE" : Exit Function
        If UCase(pEstado) = "PI" Or pEstado = "17" Then CR_f77GetUFeSocial = "PI" : Exit Function
        If UCase(pEstado) = "RJ" Or pEstado = "18" Then CR_f77GetUFeSocial = "RJ" : Exit Function
        If UCase(pEstado) = "RN" Or pEstado = "19" Then CR_f77GetUFeSocial = "RN" : Exit Function
        If UCase(pEstado) = "RS" Or pEstado = "20" Then CR_f77GetUFeSocial = "RS" : Exit Function
        If UCase(pEstado) = "RO" Or pEstado = "21" Then CR_f77GetUFeSocial = "RO" : Exit Function
        If UCase(pEstado) = "RR" Or pEstado = "22" Then CR_f77GetUFeSocial = "RR" : Exit Function
        If UCase(pEstado) = "SC" Or pEstado = "23" Then CR_f77GetUFeSocial = "SC" : Exit Function
        If UCase(pEstado) = "SP" Or pEstado = "24" Then CR_f77GetUFeSocial = "SP" : Exit Function
        If UCase(pEstado) = "SE" Or pEstado = "25" Then CR_f77GetUFeSocial = "SE" : Exit Function
        If UCase(pEstado) = "TO" Or pEstado = "26" Then CR_f77GetUFeSocial = "TO" : Exit Function
        CR_f77GetUFeSocial = ""
    End Function
    ''' <summary>
    ''' Inverse of CR_f77GetUFeSocial for letter codes: "rj" gives 18, and 18 passed back as "18"
    ''' gives "RJ" again. Numeric text is not accepted here, so "18" returns -1, as does any unknown
    ''' code.
    ''' </summary>
    Public Function CR_f77GetUFeSocialX(pEstado As String) As Integer

        If UCase(pEstado) = "AC" Then CR_f77GetUFeSocialX = 0 : Exit Function
        If UCase(pEstado) = "AL" Then CR_f77GetUFeSocialX = 1 : Exit Function
        If UCase(pEstado) = "AP" Then CR_f77GetUFeSocialX = 2 : Exit Function
        If UCase(pEstado) = "AM" Then CR_f77GetUFeSocialX = 3 : Exit Function
        If UCase(pEstado) = "BA" Then CR_f77GetUFeSocialX = 4 : Exit Function
        If UCase(pEstado) = "CE" Then CR_f77GetUFeSocialX = 5 : Exit Function
        If UCase(pEstado) = "DF" Then CR_f77GetUFeSocialX = 6 : Exit Function
        If UCase(pEstado) = "ES" Then CR_f77GetUFeSocialX = 7 : Exit Function
        If UCase(pEstado) = "GO" Then CR_f77GetUFeSocialX = 8 : Exit Function
        If UCase(pEstado) = "MA" Then CR_f77GetUFeSocialX = 9 : Exit Function
        If UCase(pEstado) = "MT" Then CR_f77GetUFeSocialX = 10 : Exit Function
        If UCase(pEstado) = "MS" Then CR_f77GetUFeSocialX = 11 : Exit Function
        If UCase(pEstado) = "MG" Then CR_f77GetUFeSocialX = 12 : Exit Function
        If UCase(pEstado) = "PA" Then CR_f77GetUFeSocialX = 13 : Exit Function
        If UCase(pEstado) = "PB" Then CR_f77GetUFeSocialX = 14 : Exit Function
        If UCase(pEstado) = "PR" Then CR_f77GetUFeSocialX = 15 : Exit Function
        If UCase(pEstado) = "PE" Then CR_f77GetUFeSocialX = 16 : Exit Function
        If UCase(pEstado) = "PI" Then CR_f77GetUFeSocialX = 17 : Exit Function
        If UCase(pEstado) = "RJ" Then CR_f77GetUFeSocialX = 18 : Exit Function
        If UCase(pEstado) = "RN" Then CR_f77GetUFeSocialX = 19 : Exit Function
        If UCase(pEstado) = "RS" Then CR_f77GetUFeSocialX = 20 : Exit Function
        If UCase(pEstado) = "RO" Then CR_f77GetUFeSocialX = 21 : Exit Function
        If UCase(pEstado) = "RR" Then CR_f77GetUFeSocialX = 22 : Exit Function
        If UCase(pEstado) = "SC" Then CR_f77GetUFeSocialX = 23 : Exit Function
        If UCase(pEstado) = "SP" Then CR_f77GetUFeSocialX = 24 : Exit Function
        If UCase(pEstado) = "SE" Then CR_f77GetUFeSocialX = 25 : Exit Function
        If UCase(pEstado) = "TO" Then CR_f77GetUFeSocialX = 26 : Exit Function
        CR_f77GetUFeSocialX = -1
    End Function
    ''' <summary>
    ''' Shows a message rating throughput from a record count and an elapsed time, which the message
    ''' text treats as seconds; nothing is shown when no records were found.
    ''' </summary>
    Public Sub pAnaliseTempo(vlTempoTotal As Integer, vlRegistros As Integer)
        Dim vlMediaRegSeg As Double
        Dim vlPerf As String = ""

        If vlRegistros = 0 Then Exit Sub

        ' A zero time is handled on its own, which also keeps the division below from dividing by
        ' zero.
        If vlTempoTotal = 0 Then
            MsgBox6("Esta pesquisa Encontrou " & vlRegistros & " Registros em menos de um segundo. Este Resultado é considerado Muito Bom.", MsgBoxStyle.Information, "Análise de Performance")
        Else
            ' The quotient is formatted with the pattern "0.00" and stored back as a number.
            ' Example: 150 records in 4 seconds gives 37.5, which falls in the 20 to under 50 band
            ' and reads "Bom".
            vlMediaRegSeg = Format6(vlRegistros / vlTempoTotal, "0.00", 0, 0)
            ' Bands are tested from the top down: 100 and above, 50 to under 100, 20 to under 50,
            ' 10 to under 20, 5 to under 10, and below 5. The upper bounds repeated in each ElseIf
            ' are already implied by the earlier branches.
            If vlMediaRegSeg >= 100 Then
                vlPerf = "Exelente"
            ElseIf vlMediaRegSeg < 100 And vlMediaRegSeg >= 50 Then
                vlPerf = "Muito Bom"
            ElseIf vlMediaRegSeg < 50 And vlMediaRegSeg >= 20 Then
                vlPerf = "Bom"
            ElseIf vlMediaRegSeg < 20 And vlMediaRegSeg >= 10 Then
                vlPerf = "Razoável"
            ElseIf vlMediaRegSeg < 10 And vlMediaRegSeg >= 5 Then
                vlPerf = "de Baixa Performance"
            ElseIf vlMediaRegSeg < 5 Then
                vlPerf = "de Baixíssima Performance"
            End If

            MsgBox6("Esta pesquisa Encontrou uma média de " & vlMediaRegSeg & " Registros por segundo. Este Resultado é considerado " & vlPerf & ".", MsgBoxStyle.Information, "Análise de Performance")
        End If
    End Sub
    ''' <summary>
    ''' Returns True when pNroRecibo is already recorded in the table tied to the type in
    ''' pTipoConsulta, and False when it is absent or when any error occurs along the way.
    ''' </summary>
    Public Function fBuscaRetorno5000(pTipoConsulta As String, _
                                      pNroRecibo As String) As Boolean
        Dim SQL As String = ""
        Dim SQLWhere As String = ""
        Dim rsTmp As ADODB.Recordset
        Dim Tabela As String = ""

        On Error GoTo Erro

        '-- TRATAMENTO DE ERROS
        fBuscaRetorno5000 = False

        ' Each listed type picks one table. A type not listed leaves Tabela empty, so the query
        ' goes out without a table name; any error it raises goes to Erro and the result is False.
        If pTipoConsulta = "S-5001" Then Tabela = "ESO_S5001_BASETRAB"
        If pTipoConsulta = "S-5002" Then Tabela = "ESO_S5002_IRRF"
        If pTipoConsulta = "S-5011" Then Tabela = "ESO_S5011_CSCC"
        If pTipoConsulta = "S-5012" Then Tabela = "ESO_S5012_IRRF_CC"
        If pTipoConsulta = "S-5003" Then Tabela = "ESO_S5003_FGTS_TRAB"
        If pTipoConsulta = "S-5013" Then Tabela = "ESO_S5013_FGTS_CONTR"

        '---------------------------------------------------------------------------------------------------------------------------------------------
        '-- SELECT BASEADO NO CODIGO GRAVADO
        '---------------------------------------------------------------------------------------------------------------------------------------------
        SQL = "SELECT nrRecArqBase FROM " & Tabela
        ' Single quotes in the receipt are doubled so the value stays inside the SQL string
        ' literal. Unlike ESO_ContaReg, this text goes straight to the connection without
        ' oSQL.CR_Traduz.
        SQL = SQL & " WHERE nrRecArqBase = '" & Replace(pNroRecibo, "'", "''") & "'"
        '--- EXECUTA O SELECT
        rsTmp = HSIS.BDConexao.Execute(SQL)
        ' Only existence is tested; the field value itself is never read.
        If Not rsTmp.EOF Then
            fBuscaRetorno5000 = True '-- JA EXISTE INFORMACAO
        Else
            '-- NAO EXISTE
        End If
' Shared exit: both the normal path and the error handler end here, so the recordset is closed on
' either route.
L1:
        '-- FECHA O RECORDSET
        If Not rsTmp Is Nothing Then rsTmp.Close()
        rsTmp = Nothing
        Exit Function

' Any runtime error after the On Error line lands here. The result is set to False, and Resume L1
' continues at the cleanup label, clearing the error state.
Erro:
        fBuscaRetorno5000 = False
        Resume L1
    End Function

End Module
