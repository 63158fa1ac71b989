' Reads and writes payroll rows through ADODB for one company context. Each query function builds
' its SQL by string concatenation, doubles single quotes in text arguments and formats dates
' through CR77Lib.oLib. It then runs the statement on CR77LibLogin.HSIS.BDConexao and either
' copies the first row or walks all rows into its result. Each function that reads a recordset
' exits the same way: success falls into Trata_Fim, while an error jumps to Trata_Erro, sets the
' failure value and resumes at Trata_Fim, which closes the recordset. Depending on the function,
' failure comes back as False, -1, 0 or an empty string, and the mvar fields hold settings pushed
' in through the CR_ properties.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports VBLibrary
Imports System.Windows.Forms

Partial Friend Class o77CRLib

    ''' <summary>
    ''' Backs CR_Cnx; the queries in this class run on CR77LibLogin.HSIS.BDConexao, not on this
    ''' connection.
    ''' </summary>
    Dim mvarCn As ADODB.Connection
    Dim mvarEsquema As String = ""
    Dim mvarNroModulo As Short
    Dim mvarNroEstacoes As Short
    Dim mvarNroWSAtual As Short
    Dim mvarNrolicenca As Integer
    Dim mvarCodEmpresa As String = ""
    Dim mvarCodEmpTab As String = ""
    Dim mvarEmpNome As String = ""
    Dim mvarUsrNome As String = ""
    Dim mvarUsrNivel As Short
    ''' <summary>
    ''' Database type code passed to CR_FormatData only in CR_f77GetVlrRubFF; the other queries pass
    ''' CR77LibLogin.HSIS.BDClasse instead.
    ''' </summary>
    Dim mvarTipoBanco As Short
    Dim mvarNomePessoa As String = ""
    Dim mvarNomeUsuario As String = ""
    Dim mvarNroMatricula As Integer
    Dim mvarTipoPessoa As String = ""
    Dim mvarClasseRef As String = ""
    Dim mvarDirSistema As String = ""
    Dim mvarTipoRestricao As Short
    Dim mvarValorPassagem As Double
    Dim mvarCustomID As String = ""
    Dim mvarInclusao As Short
    Dim mvarAprovAdmissao As Short
    Dim mvarVerExisteCtrlGerEvt As Boolean
    Dim mvarTabExisteCtrlGerEvt As Boolean

    ''' <summary>
    ''' Looks up the monetary value of one rubric in FICHAFINANC_DETALHE, matched on person,
    ''' competence, both sheet types, validity start date, sheet character and rubric code. Returns
    ''' True whenever the query runs, with rValor 0 if no row matches, so True alone does not mean
    ''' the rubric exists. Returns False after showing the error otherwise.
    ''' </summary>
    Public Function CR_f77GetVlrRubFF( _
                               ByVal pCodPessoa As Integer, _
                               ByVal pCompet As Integer, _
                               ByVal pTipoFolha As String, _
                               ByVal pTipoFolhaSecund As String, _
                               ByVal pDtInicVigencia As String, _
                               ByVal pCaracFolha As Short, _
                               ByVal pCodRub As Short, _
                               ByRef rValor As Double) As Boolean

        On Error GoTo Trata_Erro

        Dim sSQL As String = "SELECT finValorMonetario"
        Dim RdoTmp As ADODB.Recordset
        CR_f77GetVlrRubFF = False

        ' Reset first so that both the no-row case and the error path hand back 0 through rValor.
        rValor = 0

        sSQL = sSQL & " FROM FICHAFINANC_DETALHE"
        sSQL = sSQL & " WHERE fihCodPessoa=" & pCodPessoa
        sSQL = sSQL & " AND fihDataCompet=" & pCompet
        sSQL = sSQL & " AND finTipoFolha = '" & Replace(pTipoFolha, "'", "''") & "'"
        sSQL = sSQL & " AND finTipoFolhaSecund = '" & Replace(pTipoFolhaSecund, "'", "''") & "'"
        ' The date literal is formatted for mvarTipoBanco rather than for HSIS.BDClasse as
        ' elsewhere in this class.
        sSQL = sSQL & " AND finDtInicVigencia = " & CR77Lib.oLib.CR_FormatData(pDtInicVigencia, mvarTipoBanco)
        sSQL = sSQL & " AND finCaracFolha = " & pCaracFolha
        sSQL = sSQL & " AND finCodigoRubrica=" & pCodRub

        RdoTmp = CR77LibLogin.HSIS.BDConexao.Execute(sSQL)
        With RdoTmp
            ' Only the first row is read; if several rows match, the rest are ignored.
            If Not .EOF Then
                rValor = CR77Lib.oLib.CR_fFormataValor(.Fields("finValorMonetario").Value)
            End If
        End With

        CR_f77GetVlrRubFF = True
Trata_Fim:
        If Not RdoTmp Is Nothing Then
            RdoTmp.Close()
        End If
        RdoTmp = Nothing
        Exit Function

Trata_Erro:
        CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Busca Valor Rubrica Ficha Financeira", 0)
        CR_f77GetVlrRubFF = False
        Resume Trata_Fim

    End Function

    ''' <summary>
    ''' Returns eprCodSusp of the company's process numbered pNroProcesso, or an empty string when
    ''' no row is found or the query fails; errors are not shown to the user.
    ''' </summary>
    Public Function CR_f77GetCodSuspProcesso(ByVal pCodEmpresa As String, ByVal pNroProcesso As String) As String

        On Error GoTo Trata_Erro

        Dim sSQL As String = "SELECT eprCodSusp FROM ESO_PROCESSO_ESOCIAL "
        CR_f77GetCodSuspProcesso = ""

        Dim RdoTmp As ADODB.Recordset

        sSQL = sSQL & " WHERE eprCodEmpresa = '" & Replace(pCodEmpresa, "'", "''") & "'"
        sSQL = sSQL & " AND  eprNrProcesso = '" & Replace(pNroProcesso, "'", "''") & "'"
        RdoTmp = CR77LibLogin.HSIS.BDConexao.Execute(sSQL)
        With RdoTmp
            If Not .EOF Then
                ' Prefixing with an empty string turns a DBNull column into "" instead of raising
                ' a conversion error.
                CR_f77GetCodSuspProcesso = "" & .Fields("eprCodSusp").Value
            End If
        End With

Trata_Fim:
        If Not RdoTmp Is Nothing Then
            RdoTmp.Close()
        End If
        RdoTmp = Nothing
        Exit Function

Trata_Erro:
        CR_f77GetCodSuspProcesso = ""
        Resume Trata_Fim

    End Function

    ''' <summary>
    ''' Returns eprTpProcesso of the company's process, or 0 when the row is missing, the column is
    ''' null or the query fails, so a caller cannot tell those cases from a stored 0.
    ''' </summary>
    Public Function CR_f77GetTpProcesso(ByVal pCodEmpresa As String, _
                                        ByVal pNroProcesso As String) As Short

        On Error GoTo Trata_Erro

        Dim sSQL As String = "SELECT * FROM ESO_PROCESSO_ESOCIAL "
        Dim RdoTmp As ADODB.Recordset = Nothing
        CR_f77GetTpProcesso = 0

        sSQL = sSQL & " WHERE eprCodEmpresa = '" & Replace(pCodEmpresa, "'", "''") & "'"
        sSQL = sSQL & " AND  eprNrProcesso = '" & Replace(pNroProcesso, "'", "''") & "'"
        RdoTmp = CR77LibLogin.HSIS.BDConexao.Execute(sSQL)
        With RdoTmp
            If Not .EOF Then
                ' The concatenation yields a string that Option Strict Off converts back to Short:
                ' a stored 2 becomes "02" and then 2, while DBNull becomes "0" and then 0.
                CR_f77GetTpProcesso = 0 & .Fields("eprTpProcesso").Value
            End If
        End With

Trata_Fim:
        If Not RdoTmp Is Nothing Then
            RdoTmp.Close()
        End If
        RdoTmp = Nothing
        Exit Function

Trata_Erro:
        CR_f77GetTpProcesso = 0
        Resume Trata_Fim

    End Function

    ''' <summary>
    ''' Counts the distinct matriculas of ESO_CAD_TRABALHADOR in the given environment whose most
    ''' recent row with a return receipt is not marked "E". Returns False only if an error occurs,
    ''' and pNroVinculos then stays 0 because it is assigned only after the loop.
    ''' </summary>
    Public Function CR_f77GetNroVinculos(ByVal pCodEmpresa As String, _
                                         ByVal pgTipoAmbAtualeSocial As Integer, _
                                         ByRef pNroVinculos As Integer) As Boolean

        On Error GoTo Trata_Erro

        Dim sSQL As String = "SELECT matricula, Exportado from ESO_CAD_TRABALHADOR"
        Dim RdoTmp As ADODB.Recordset
        Dim nQtdVinculos As Integer = 0
        Dim nMatricula As Integer = 0

        CR_f77GetNroVinculos = True
        pNroVinculos = 0

        sSQL = sSQL & " WHERE codempresa='" & Replace(pCodEmpresa, "'", "''") & "'"
        sSQL = sSQL & " AND tpAmb = " & pgTipoAmbAtualeSocial

        '*** Tem recibo de retorno válido e evento não excluído
        sSQL = sSQL & " AND (not nrReciboRetorno is null "
        ' An empty receipt string is also rejected only when BDClasse differs from 1; with class 1
        ' only null is checked.
        If CR77LibLogin.HSIS.BDClasse <> 1 Then
            sSQL = sSQL & " and nrReciboRetorno <> '')"
        Else
            sSQL = sSQL & ")"
        End If

        ' Ordering by matricula and then newest generation first puts each worker's latest row
        ' first, which the loop below relies on.
        sSQL = sSQL & " ORDER BY matricula, DataGeracao DESC, HoraGeracao DESC"

        RdoTmp = CR77LibLogin.HSIS.BDConexao.Execute(sSQL)
        With RdoTmp
            If Not .EOF Then
                Do While Not .EOF
                    ' Only the first row of each matricula is examined. A worker whose newest row
                    ' has Exportado "E" is not counted even if an older row holds another value,
                    ' and a null Exportado on the newest row also leaves the worker out.
                    If .Fields("matricula").Value <> nMatricula Then
                        If Not IsDBNull(.Fields("Exportado").Value) Then
                            If .Fields("Exportado").Value <> "E" Then 'Evento excluido
                                nQtdVinculos += 1
                            End If
                        End If
                        ' Remembering the matricula makes the loop skip that worker's older rows.
                        nMatricula = .Fields("matricula").Value
                    End If
                    .MoveNext()
                Loop
            End If
        End With

        pNroVinculos = nQtdVinculos
Trata_Fim:
        If Not RdoTmp Is Nothing Then
            RdoTmp.Close()
        End If
        RdoTmp = Nothing
        Exit Function

Trata_Erro:
        CR_f77GetNroVinculos = False
        Resume Trata_Fim

    End Function


    ''' <summary>
    ''' Write-only setters like this one only store the value in the matching mvar field, with no
    ''' validation and no getter.
    ''' </summary>
    Public WriteOnly Property CR_AprovAdmissao() As Short
        Set(ByVal Value As Short)
            mvarAprovAdmissao = Value
        End Set
    End Property

    ''' <summary>
    ''' Stores and returns the ADODB connection exactly as given, with no check that it is open.
    ''' </summary>
    Public Property CR_Cnx() As ADODB.Connection
        Get
            CR_Cnx = mvarCn
        End Get
        Set(ByVal Value As ADODB.Connection)
            mvarCn = Value
        End Set
    End Property

    ''' <summary>
    ''' One of the two settings that can be read back; the methods in this class take the company as
    ''' a parameter instead of reading this field.
    ''' </summary>
    Public Property CR_CodEmpresa() As String
        Get
            CR_CodEmpresa = mvarCodEmpresa
        End Get
        Set(ByVal Value As String)
            mvarCodEmpresa = Value
        End Set
    End Property

    Public WriteOnly Property CR_CodEmpTabela() As String
        Set(ByVal Value As String)
            mvarCodEmpTab = Value
        End Set
    End Property

    Public WriteOnly Property CR_CustomID() As String
        Set(ByVal Value As String)
            mvarCustomID = Value
        End Set
    End Property

    Public WriteOnly Property CR_DBEsquema() As String
        Set(ByVal Value As String)
            mvarEsquema = Value
        End Set
    End Property

    Public WriteOnly Property CR_DirSistema() As String
        Set(ByVal Value As String)
            mvarDirSistema = Value
        End Set
    End Property

    ''' <summary>
    ''' Counts the leave days of pCodPessoa inside pDataIni..pDataFim, both ends inclusive.
    ''' pDataIni and pDataFim are date strings that CDate must accept. pAfetaFerias = 1 limits the
    ''' count to leave types whose tafAfetaFerias is 1 or 3. On error the result stays 0 after
    ''' CR_ExibeErros, so it reads the same as no leave.
    ''' </summary>
    Public Function CR_f760047(ByVal pCodPessoa As Integer, ByVal pDataIni As String, ByVal pDataFim As String, ByVal pAfetaFerias As Integer) As Short

        On Error GoTo Trata_Erro

        Dim sSQL As String

        Dim RdoTmp As ADODB.Recordset
        Dim PosIni1 As String, PosFim1 As String
        Dim fDiasAfastados As Single = 0

        CR_f760047 = 0

        sSQL = "SELECT hafDataInicioAfast, hafDataRetorno"
        sSQL = sSQL & " FROM HIST_AFASTAMENTO"
        ' Any value other than 1 counts every leave type of the person.
        If CShort(pAfetaFerias) = 1 Then 'Verificar apenas os afastamentos que afetam férias
            sSQL = sSQL & " ,TIPO_AFASTAMENTO"
            sSQL = sSQL & " WHERE hafTipoAfastamento=tafTipoAfastamento"
            sSQL = sSQL & " AND (tafAfetaFerias=1 OR tafAfetaFerias=3)"
            sSQL = sSQL & " AND hafCodPessoa=" & pCodPessoa
        Else
            sSQL = sSQL & " WHERE hafCodPessoa=" & pCodPessoa
        End If
        ' A leave overlaps the period when it starts by pDataFim and either has no return date or
        ' returns on or after pDataIni.
        sSQL = sSQL & " AND hafDataInicioAfast <= " & CR77Lib.oLib.CR_FormatData(pDataFim, CR77LibLogin.HSIS.BDClasse)
        sSQL = sSQL & " AND (hafDataRetorno is Null or hafDataRetorno >=" & CR77Lib.oLib.CR_FormatData(pDataIni, CR77LibLogin.HSIS.BDClasse) & ")"
        sSQL = sSQL & " ORDER BY hafDataInicioAfast ASC"
        RdoTmp = CR77LibLogin.HSIS.BDConexao.Execute(sSQL)

        If Not RdoTmp.EOF Then
            ' Each row adds its own clipped span, so two leaves that overlap each other are both
            ' counted in full.
            Do While Not RdoTmp.EOF
                ' A leave that began before pDataIni is clipped to start at pDataIni.
                If VB6VariantMethods.DateDiff6("d", CDate(pDataIni), RdoTmp.Fields("hafDataInicioAfast").Value, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) < 0 Then
                    ' PosIni1 and PosFim1 are Strings, so database dates pass through the current
                    ' culture's text form and back through CDate.
                    PosIni1 = pDataIni
                Else
                    PosIni1 = RdoTmp.Fields("hafDataInicioAfast").Value
                End If
                ' A leave with no return date is still open and runs to pDataFim.
                If IsDBNull(RdoTmp.Fields("hafDataRetorno").Value) Then
                    PosFim1 = pDataFim
                Else
                    ' A return after pDataFim is clipped to pDataFim.
                    If VB6VariantMethods.DateDiff6("d", RdoTmp.Fields("hafDataRetorno").Value, CDate(pDataFim), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) < 0 Then
                        PosFim1 = pDataFim
                    Else
                        PosFim1 = RdoTmp.Fields("hafDataRetorno").Value
                    End If
                End If

                ' The count is inclusive. For a period of 1 to 31 March, a leave from 20 February
                ' returning 5 March clips to 1 to 5 March, DateDiff gives 4 and the +1 makes 5
                ' days. An open leave starting 25 March adds 7.
                fDiasAfastados += VB6VariantMethods.DateDiff6("d", CDate(PosIni1), CDate(PosFim1), FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1) + 1
                RdoTmp.MoveNext()
            Loop
        End If

        ' CShort raises an overflow past 32767 days, which lands in Trata_Erro and leaves the
        ' result at 0.
        CR_f760047 = CShort(fDiasAfastados)

Trata_Fim:
        If Not RdoTmp Is Nothing Then
            RdoTmp.Close()
        End If
        RdoTmp = Nothing
        Exit Function

Trata_Erro:
        CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "DiasAfastados", 0)
        Resume Trata_Fim

    End Function

    ''' <summary>
    ''' Rebuilds the GPS totals stored in GPRS from GPS_VALORES, for one company or for all when
    ''' pCodEmpresa is blank. It first warns when any GPRS row already carries a non-zero
    ''' grpCompetRet. Returns True when the rebuild finishes, and False when the user cancels at the
    ''' prompt or an error occurs.
    ''' </summary>
    Public Function CR_f76AtualizaValoresGPS(ByVal pCodEmpresa As String, ByVal pCompetIni As Integer, ByVal pCompetFim As Integer, ByVal pCompet13S As Integer) As Boolean

        Dim sSQL As String = ""
        Dim vVlrRet As Double
        Dim vVlrPgCoop As Double
        Dim vVlrFatTom As Double
        Dim vVlr1 As Double
        Dim RdoTmp As ADODB.Recordset
        Dim sMensagem As String = ""

        On Error GoTo Trata_Erro

        sSQL = "SELECT * FROM GPRS"
        If Trim(pCodEmpresa) <> "" Then
            sSQL = sSQL & " WHERE grpCodEmpresa = '" & Replace(pCodEmpresa, "'", "''") & "'"
            sSQL = sSQL & " AND grpCompetRet Is Not Null AND grpCompetRet <> 0"
        Else
            sSQL = sSQL & " WHERE grpCompetRet Is Not Null AND grpCompetRet <> 0"
        End If
        RdoTmp = CR77LibLogin.HSIS.BDConexao.Execute(sSQL)

        ' A non-zero grpCompetRet is what this method itself writes below, so such rows are read
        ' as another run in progress; answering No carries on regardless.
        If Not RdoTmp.EOF Then
            sMensagem = "Há algum processo (Emissão GPS, Geração SEFIP, Resumo Empresa, Resumo GPS) em andamento"
            If Trim(pCodEmpresa) <> "" Then
                sMensagem = sMensagem & " para a empresa selecionada!"
            Else
                sMensagem = sMensagem & " para a empresa selecionada ou outra empresa da base!"
            End If
            sMensagem = sMensagem & " Certifique-se de que não haja nenhum outro processo em execução antes de prosseguir."
            sMensagem = sMensagem & " Cancela execução para verificação?"
            If VB6Methods.MsgBox6(sMensagem, MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
                CR_f76AtualizaValoresGPS = False
                GoTo Trata_Fim
            End If
        End If

        ' Zeroing every targeted row first means GPRS rows with no GPS_VALORES in the chosen
        ' competences end at 0 instead of keeping old totals. It also clears the in-progress mark.
        sSQL = "UPDATE GPRS SET "
        sSQL = sSQL & "grpValorRet = 0,"
        sSQL = sSQL & "grpVlrPgCoop = 0,"
        sSQL = sSQL & "grpVlrFatTom = 0,"
        sSQL = sSQL & "grpCompetRet = 0,"
        sSQL = sSQL & "grpValor1 = 0"
        If Trim(pCodEmpresa) <> "" Then
            sSQL = sSQL & " WHERE grpCodEmpresa = '" & Replace(pCodEmpresa, "'", "''") & "'"
        End If
        CR77LibLogin.HSIS.BDConexao.Execute(sSQL)

        sSQL = "SELECT gpsCodEmpresa, gpsCodGPS, "
        sSQL = sSQL & " sum(gpsValorRet) AS ValorRet,"
        sSQL = sSQL & " sum(gpsVlrPgCoop) AS VlrPgCoop, "
        sSQL = sSQL & " sum(gpsVlrFatTom) AS VlrFatTom,"
        sSQL = sSQL & " sum(gpsValor1) AS Valor1"
        sSQL = sSQL & " FROM GPS_VALORES"
        ' With pCompetFim 0, the filter matches pCompetIni and/or pCompet13S exactly; otherwise it
        ' matches the range plus pCompet13S. For example, 1, 3 and 13 give WHERE ((gpsCompet >= 1
        ' AND gpsCompet <= 3) OR gpsCompet = 13).
        If pCompetFim = 0 Then
            If pCompetIni <> 0 Then
                sSQL = sSQL & " WHERE (gpsCompet = " & CStr(pCompetIni)
                If pCompet13S <> 0 Then
                    sSQL = sSQL & " OR gpsCompet = " & CStr(pCompet13S)
                End If
                sSQL = sSQL & ")"
            ElseIf pCompet13S <> 0 Then
                sSQL = sSQL & " WHERE gpsCompet = " & CStr(pCompet13S)
            End If
        Else
            If pCompet13S <> 0 Then
                sSQL = sSQL & " WHERE ((gpsCompet >= " & CStr(pCompetIni)
                sSQL = sSQL & " AND gpsCompet <= " & CStr(pCompetFim) & ")"
                sSQL = sSQL & " OR gpsCompet = " & CStr(pCompet13S) & ")"
            Else
                sSQL = sSQL & " WHERE (gpsCompet >= " & CStr(pCompetIni)
                sSQL = sSQL & " AND gpsCompet <= " & CStr(pCompetFim) & ")"
            End If
        End If
        If Trim(pCodEmpresa) <> "" Then
            sSQL = sSQL & " AND gpsCodEmpresa = '" & Replace(pCodEmpresa, "'", "''") & "'"
        End If
        ' Produces one row per company and GPS code, matching the grpCodEmpresa and grpCodGRPS key
        ' used by the update below.
        sSQL = sSQL & " GROUP BY gpsCodEmpresa, gpsCodGPS"
        sSQL = sSQL & " ORDER BY gpsCodEmpresa, gpsCodGPS"
        RdoTmp = CR77LibLogin.HSIS.BDConexao.Execute(sSQL)
        If Not RdoTmp.EOF Then
            Do While Not RdoTmp.EOF
                ' SUM returns null when a group holds only null values; such totals are written as
                ' 0.
                If Not IsDBNull(RdoTmp.Fields("ValorRet").Value) Then
                    vVlrRet = CR77Lib.oLib.CR_fFormataValor(RdoTmp.Fields("ValorRet").Value)
                Else
                    vVlrRet = 0
                End If
                If Not IsDBNull(RdoTmp.Fields("VlrPgCoop").Value) Then
                    vVlrPgCoop = CR77Lib.oLib.CR_fFormataValor(RdoTmp.Fields("VlrPgCoop").Value)
                Else
                    vVlrPgCoop = 0
                End If
                If Not IsDBNull(RdoTmp.Fields("VlrFatTom").Value) Then
                    vVlrFatTom = CR77Lib.oLib.CR_fFormataValor(RdoTmp.Fields("VlrFatTom").Value)
                Else
                    vVlrFatTom = 0
                End If
                If Not IsDBNull(RdoTmp.Fields("Valor1").Value) Then
                    vVlr1 = CR77Lib.oLib.CR_fFormataValor(RdoTmp.Fields("Valor1").Value)
                Else
                    vVlr1 = 0
                End If

                sSQL = "UPDATE GPRS SET "
                sSQL = sSQL & "grpValorRet = " & CR77Lib.oLib.CR_DesformatVlr(CStr(vVlrRet)) & ","
                sSQL = sSQL & "grpVlrPgCoop = " & CR77Lib.oLib.CR_DesformatVlr(CStr(vVlrPgCoop)) & ","
                sSQL = sSQL & "grpVlrFatTom = " & CR77Lib.oLib.CR_DesformatVlr(CStr(vVlrFatTom)) & ","
                sSQL = sSQL & "grpValor1 = " & CR77Lib.oLib.CR_DesformatVlr(CStr(vVlr1)) & ","
                ' Each updated row is stamped with pCompetIni, or with pCompet13S when pCompetIni
                ' is 0. This non-zero value is what the opening check detects on the next run.
                If pCompetIni <> 0 Then
                    sSQL = sSQL & "grpCompetRet = " & CStr(pCompetIni)
                Else
                    sSQL = sSQL & "grpCompetRet = " & CStr(pCompet13S)
                End If
                sSQL = sSQL & " WHERE "
                sSQL = sSQL & " grpCodEmpresa ='" & RdoTmp.Fields("gpsCodEmpresa").Value & "'"
                sSQL = sSQL & " AND grpCodGRPS = " & RdoTmp.Fields("gpsCodGPS").Value
                ' An error part-way jumps to Trata_Erro and returns False; rows already reset or
                ' updated by earlier statements are not undone here.
                CR77LibLogin.HSIS.BDConexao.Execute(sSQL)

                RdoTmp.MoveNext()
            Loop
        End If
        CR_f76AtualizaValoresGPS = True

Trata_Fim:
        If Not RdoTmp Is Nothing Then
            RdoTmp.Close()
        End If
        RdoTmp = Nothing
        Exit Function

Trata_Erro:
        ' Reports through CR_TrataErros rather than CR_ExibeErros, passing ErrorToString() for the
        ' current error.
        CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Atualiza Valores GPS")
        CR_f76AtualizaValoresGPS = False
        Resume Trata_Fim

    End Function

    ''' <summary>
    ''' Writes the document number, type, date and note onto the RGL_HISTORICO_SALARIAL row keyed by
    ''' person, change date and reason code. Returns 0 once the UPDATE runs, even when no row
    ''' matched, and -1 on error.
    ''' </summary>
    Public Function CR_f77GravaHistSalarialDocumentos(ByVal pCodPessoa As Integer, ByVal pDataAlteracao As String, ByVal pCodMotivo As String, ByVal pNroDoc As String, ByVal pTipoDoc As String, ByVal pDataDoc As String, ByVal pObservacaoDoc As String) As Short

        On Error GoTo Trata_Erro

        Dim sSQL As String
        Dim RdoTmp As ADODB.Recordset

        sSQL = "UPDATE RGL_HISTORICO_SALARIAL SET "
        sSQL = sSQL & " NroDocumento = '" & Replace(pNroDoc, "'", "''") & "'"
        sSQL = sSQL & " ,TipoDocumento = '" & Replace(pTipoDoc, "'", "''") & "'"
        ' Both dates become literals for the current database class through CR_fFormatData, so the
        ' key date must format to the stored value for the WHERE to match.
        sSQL = sSQL & " ,DataDocumento = " & CR77Lib.oLib.CR_fFormatData(pDataDoc, CR77LibLogin.HSIS.BDClasse)
        sSQL = sSQL & " , ObservacaoDocumento = '" & Replace(pObservacaoDoc, "'", "''") & "'"
        sSQL = sSQL & " WHERE "
        sSQL = sSQL & " CodPessoa = " & pCodPessoa
        sSQL = sSQL & " AND DataAlteracao = " & CR77Lib.oLib.CR_fFormatData(pDataAlteracao, CR77LibLogin.HSIS.BDClasse)
        sSQL = sSQL & " AND CodMotivo = '" & Replace(pCodMotivo, "'", "''") & "'"

        CR77LibLogin.HSIS.BDConexao.Execute(sSQL)

        CR_f77GravaHistSalarialDocumentos = 0

Trata_Fim:
        If Not RdoTmp Is Nothing Then
            RdoTmp.Close()
        End If
        RdoTmp = Nothing
        Exit Function

Trata_Erro:
        CR_f77GravaHistSalarialDocumentos = -1
        Resume Trata_Fim

    End Function

    ''' <summary>
    ''' Stores the original change date on the salary-history row with the same key. Return 0 leaves
    ''' at once on success; on error the handler sets -1 and Trata_Fim returns it.
    ''' </summary>
    Public Function CR_f77HistSalGravaDataAltOriginal(ByVal pCodPessoa As Integer, ByVal pDataAlteracao As String, ByVal pCodMotivo As String, ByVal pDataAltOriginal As String) As Short

        On Error GoTo Trata_Erro

        Dim sSQL As String

        sSQL = "UPDATE RGL_HISTORICO_SALARIAL SET "
        sSQL = sSQL & " DataAltOriginal = " & CR77Lib.oLib.CR_fFormatData(pDataAltOriginal, CR77LibLogin.HSIS.BDClasse)
        sSQL = sSQL & " WHERE "
        sSQL = sSQL & " CodPessoa = " & pCodPessoa
        sSQL = sSQL & " AND DataAlteracao = " & CR77Lib.oLib.CR_fFormatData(pDataAlteracao, CR77LibLogin.HSIS.BDClasse)
        sSQL = sSQL & " AND CodMotivo = '" & Replace(pCodMotivo, "'", "''") & "'"

        CR77LibLogin.HSIS.BDConexao.Execute(sSQL)

        Return 0

Trata_Fim:
        Return CR_f77HistSalGravaDataAltOriginal

Trata_Erro:
        CR_f77HistSalGravaDataAltOriginal = -1
        Resume Trata_Fim

    End Function

    ''' <summary>
    ''' Reads the document fields of one salary-history row into the ByRef arguments. When no row
    ''' matches, the arguments keep whatever the caller passed and the result is still 0; -1 means
    ''' the query failed.
    ''' </summary>
    Public Function CR_f77BuscaHistSalarialDocumentos(ByVal pCodPessoa As Integer, ByVal pDataAlteracao As String, ByVal pCodMotivo As String, ByRef pNroDoc As String, ByRef pTipoDoc As String, ByRef pDataDoc As String, ByRef pObservacaoDoc As String) As Short

        On Error GoTo Trata_Erro

        Dim sSQL As String
        Dim RdoTmp As ADODB.Recordset

        sSQL = "SELECT NroDocumento, TipoDocumento, DataDocumento, ObservacaoDocumento"
        sSQL = sSQL & " FROM RGL_HISTORICO_SALARIAL "
        sSQL = sSQL & " WHERE "
        sSQL = sSQL & " CodPessoa = " & pCodPessoa
        sSQL = sSQL & " AND DataAlteracao = " & CR77Lib.oLib.CR_fFormatData(pDataAlteracao, CR77LibLogin.HSIS.BDClasse)
        sSQL = sSQL & " AND CodMotivo = '" & Replace(pCodMotivo, "'", "''") & "'"

        RdoTmp = CR77LibLogin.HSIS.BDConexao.Execute(sSQL)
        With RdoTmp
            If Not .EOF Then
                ' The empty-string prefix turns null columns into "", and DataDocumento comes back
                ' in the default text form of the stored date.
                pNroDoc = "" & .Fields("NroDocumento").Value
                pTipoDoc = "" & .Fields("TipoDocumento").Value
                pDataDoc = "" & .Fields("DataDocumento").Value
                pObservacaoDoc = "" & .Fields("ObservacaoDocumento").Value
            End If
        End With

        CR_f77BuscaHistSalarialDocumentos = 0

Trata_Fim:
        If Not RdoTmp Is Nothing Then
            RdoTmp.Close()
        End If
        RdoTmp = Nothing
        Exit Function

Trata_Erro:
        CR_f77BuscaHistSalarialDocumentos = -1
        Resume Trata_Fim

    End Function

    ''' <summary>
    ''' Reads DataAltOriginal of one salary-history row into pDataAltOriginal, which is left
    ''' unchanged when no row matches. Returns 0 on success and -1 on error.
    ''' </summary>
    Public Function CR_f77HistSalBuscaDataAltOriginal(ByVal pCodPessoa As Integer, ByVal pDataAlteracao As String, ByVal pCodMotivo As String, ByRef pDataAltOriginal As String) As Short

        On Error GoTo Trata_Erro

        Dim sSQL As String
        Dim RdoTmp As ADODB.Recordset

        sSQL = "SELECT DataAltOriginal"
        sSQL = sSQL & " FROM RGL_HISTORICO_SALARIAL "
        sSQL = sSQL & " WHERE "
        sSQL = sSQL & " CodPessoa = " & pCodPessoa
        sSQL = sSQL & " AND DataAlteracao = " & CR77Lib.oLib.CR_fFormatData(pDataAlteracao, CR77LibLogin.HSIS.BDClasse)
        sSQL = sSQL & " AND CodMotivo = '" & Replace(pCodMotivo, "'", "''") & "'"

        RdoTmp = CR77LibLogin.HSIS.BDConexao.Execute(sSQL)
        With RdoTmp
            If Not .EOF Then
                ' A null column becomes an empty string, so a caller that passed "" sees "" both
                ' for a missing original date and for a missing row.
                pDataAltOriginal = "" & .Fields("DataAltOriginal").Value
            End If
        End With

        CR_f77HistSalBuscaDataAltOriginal = 0

Trata_Fim:
        If Not RdoTmp Is Nothing Then
            RdoTmp.Close()
        End If
        RdoTmp = Nothing
        Exit Function

Trata_Erro:
        CR_f77HistSalBuscaDataAltOriginal = -1
        Resume Trata_Fim

    End Function

End Class
