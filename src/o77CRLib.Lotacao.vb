' Database helpers for one partial class: each method builds a SQL string, runs it on the shared
' connection CR77LibLogin.HSIS.BDConexao, reads at most the first row and closes the recordset
' under its exit label. Errors jump to an On Error label, which either shows a message through
' CR77Lib.oErr or quietly returns a default such as "", 0 or False. One group reads
' ESTRUTURA_LOTACAO, where each row describes one segment of a lotação code by sequence number,
' start position and width, and derives display masks, counts and positions from it. The others
' read or update person, salary-table, bank-group, selection-process and module-license rows, and
' a date-format setup applies per connection. The fields mvarCodEmpresa, mvarTipoBanco and
' mvarNroModulo are shared class state, set elsewhere in the class and read here to scope or
' format queries.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VBLibrary.VB6Methods
Imports VBLibrary.VB6FileMethods

Partial Friend Class o77CRLib

    ''' <summary>
    ''' Returns the RAIS bond type stored for one person. It gives "" when the person has no row,
    ''' when the column is null, or when an error occurs, because the result is set to "" before the
    ''' query runs.
    ''' </summary>
    Public Function CR_f76GetTpVincRais(ByVal pCodPessoa As Integer) As String
        On Error GoTo CR_f76GetTpVincRais_Error
        Dim SQL As String
        Dim rs As ADODB.Recordset

        SQL = "SELECT pffRAISTpVinculo" & " FROM PESSOA_FIS_FUNC"
        CR_f76GetTpVincRais = ""
        SQL = SQL & " WHERE pffCodPessoa=" & pCodPessoa

        rs = CR77LibLogin.HSIS.BDConexao.Execute(SQL, , 0)
        If Not rs.EOF Then
            ' Concatenating with "" turns a null column into an empty string instead of raising an
            ' error.
            CR_f76GetTpVincRais = "" & rs.Fields("pffRAISTpVinculo").Value
        End If

CR_f76GetTpVincRais_Exit:
        If Not rs Is Nothing Then
            rs.Close()
        End If
        rs = Nothing
        Exit Function

CR_f76GetTpVincRais_Error:
        Dim resp As Short
        resp = CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Busca Tipo Vinculo RAIS", 0)
        Resume CR_f76GetTpVincRais_Exit
    End Function

    ''' <summary>
    ''' Looks up the value of one level of a salary table and returns it through rValor. It returns
    ''' True whenever the query runs, even if no row matches, so a caller reading True with rValor =
    ''' 0 cannot tell a missing level from a zero value; it returns False only on error.
    ''' </summary>
    Public Function CR_f76GetValorNivel(ByVal pCodGrupo As String, ByVal pCodTab As String, ByVal pDataVig As String, ByVal PCodClasse As String, ByVal pNroNivel As Short, ByRef rValor As Double, Optional ByVal pTabVincSind As Short = 0, Optional ByVal pCodSind As String = "") As Boolean
        On Error GoTo CR_f76GetValorNivel_Error
        Dim SQL As String
        Dim rs As ADODB.Recordset

        SQL = "SELECT T.ValorNivel " & " FROM CES_TABSAL_NIVEL T, CES_TABSAL_HEADER TH, EMPRESA_DESCRITOR D"
        CR_f76GetValorNivel = False
        rValor = 0

        '27/10/2004 - Ajuste para Empresas Contratadas
        SQL = SQL & " WHERE T.CodEmpresa =D.dcrCodEmpCargo"
        SQL = SQL & " AND T.CodEmpresa=TH.CodEmpresa"
        SQL = SQL & " AND T.CodGrupo=TH.CodGrupo"
        SQL = SQL & " AND T.CodTabela=TH.CodTabela"
        ' EMPRESA_DESCRITOR maps the current company mvarCodEmpresa to the company whose salary
        ' tables it uses (dcrCodEmpCargo), so levels are read from that company's rows.
        SQL = SQL & " AND D.dcrCodEmpresa='" & Replace(mvarCodEmpresa, "'", "''") & "'"

        SQL = SQL & " AND T.CodGrupo ='" & Replace(pCodGrupo, "'", "''") & "'"
        SQL = SQL & " AND T.CodTabela ='" & Replace(pCodTab, "'", "''") & "'"
        ' The date literal is formatted for the database type in mvarTipoBanco, so it must match
        ' DataVigencia exactly for the row to be found.
        SQL = SQL & " AND T.DataVigencia = " & CR77Lib.oLib.CR_FormatData(pDataVig, mvarTipoBanco)
        SQL = SQL & " AND T.CodClasse ='" & Replace(PCodClasse, "'", "''") & "'"
        SQL = SQL & " AND T.NroNivel = " & pNroNivel

        ' The union filter applies only when pTabVincSind is exactly 1; any other value ignores
        ' pCodSind, and a header for any union can then match.
        If pTabVincSind = 1 Then
            SQL = SQL & " AND TH.CodSindicato='" & Replace(pCodSind, "'", "''") & "'"
        End If

        rs = CR77LibLogin.HSIS.BDConexao.Execute(SQL, , 0)
        If Not rs.EOF Then
            If Not IsDBNull(rs.Fields("ValorNivel").Value) Then
                rValor = rs.Fields("ValorNivel").Value
            End If
        End If

        CR_f76GetValorNivel = True

CR_f76GetValorNivel_Exit:
        If Not rs Is Nothing Then
            rs.Close()
        End If
        rs = Nothing
        Exit Function

CR_f76GetValorNivel_Error:
        Dim resp As Short
        resp = CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Função: GetValorNivel", 0)
        Resume CR_f76GetValorNivel_Exit
    End Function

    ''' <summary>
    ''' Resets grpCompetRet to 0 in GPRS. pCompetIni and pCompetFim do not narrow the update.
    ''' </summary>
    Public Function CR_f76InicializaValoresGPS(ByVal pCodEmpresa As String, ByVal pCompetIni As Integer, ByVal pCompetFim As Integer) As Boolean

        Dim rs As ADODB.Recordset
        Dim SQL As String = ""

        On Error GoTo CR_f76InicializaValoresGPS_Err

        SQL = "UPDATE GPRS SET "
        SQL = SQL & "grpCompetRet = 0"
        ' An empty or all-blank company code leaves out the WHERE clause, so every GPRS row is
        ' reset.
        If Trim(pCodEmpresa) <> "" Then
            SQL = SQL & " WHERE grpCodEmpresa = '" & Replace(pCodEmpresa, "'", "''") & "'"
        End If

        CR77LibLogin.HSIS.BDConexao.Execute(SQL, , -1)

        CR_f76InicializaValoresGPS = True

CR_f76InicializaValoresGPS_Exit:
        If Not rs Is Nothing Then
            rs.Close()
        End If
        rs = Nothing
        Exit Function

' Here errors are passed to CR_TrataErros rather than CR_ExibeErros, and the function returns
' False; success returns True.
CR_f76InicializaValoresGPS_Err:
        CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Inicializa Valores GPS")
        CR_f76InicializaValoresGPS = False
        Resume CR_f76InicializaValoresGPS_Exit
    End Function

    ''' <summary>
    ''' Builds a numeric format mask with one group per lotação segment, read in sequence order.
    ''' Each digit but the last in a group is the placeholder "0" and the last is "#", and groups
    ''' are joined by an escaped dot. For segments of widths 2, 3 and 1 the loop yields
    ''' "0#\.00#\.0\.", and the trim after the loop leaves "0#\.00#\.0".
    ''' </summary>
    Public Function CR_f76LotacaoFormato() As String
        Dim SQL As String
        Dim rs As ADODB.Recordset
        Dim wMasc As String

        On Error GoTo CR_f76LotacaoFormato_Error

        SQL = "SELECT * FROM ESTRUTURA_LOTACAO ORDER BY eslLotacaoNroSeql ASC"
        wMasc = ""
        rs = CR77LibLogin.HSIS.BDConexao.Execute(SQL, , 0)
        Do While Not rs.EOF

            ' A one-position segment gets a single "0". Without this branch it would take the Else
            ' path and get "#" with no "0".
            If rs.Fields("eslLotacaoQtdePos").Value = 1 Then
                wMasc = wMasc & String6(rs.Fields("eslLotacaoQtdePos").Value, "0") & "\."
            Else
                wMasc = wMasc & String6(rs.Fields("eslLotacaoQtdePos").Value - 1, "0")
                wMasc = wMasc & String6(1, "#") & "\."
            End If

            rs.MoveNext()
        Loop
        ' Removes only the separator after the last group, and only when at least one row was
        ' read; an empty table gives "".
        If Right(wMasc, 2) = "\." Then wMasc = Left(wMasc, Len6(wMasc) - 2)

CR_f76LotacaoFormato_Exit:
        CR_f76LotacaoFormato = wMasc
        If Not rs Is Nothing Then rs.Close()
        rs = Nothing
        Exit Function

' Any error returns an empty mask rather than a partial one.
CR_f76LotacaoFormato_Error:
        wMasc = ""
        Resume CR_f76LotacaoFormato_Exit
    End Function

    ''' <summary>
    ''' Inserts a single segment with sequence 1, start position 1 and width 17, so the whole code
    ''' is one group. After this, CR_f76LotacaoNroQuebras returns 1, CR_f76LotacaoTotalPosicoes
    ''' returns 17 and CR_f76LotacaoMascara returns 17 "#" characters.
    ''' </summary>
    Public Function CR_f76LotacaoIncluiEstrutBasica() As Boolean
        Dim SQL As String
        Dim dNomeLotacao As String

        On Error GoTo CR_f76LotacaoIncluiEstrutBasica_Error

        SQL = "INSERT INTO ESTRUTURA_LOTACAO("
        dNomeLotacao = "Lotação"
        SQL = SQL & " eslLotacaoNroSeql,"
        SQL = SQL & " eslLotacaoPosInic,"
        SQL = SQL & " eslLotacaoQtdePos,"
        SQL = SQL & " eslLotacaoDenominacao,"
        SQL = SQL & "eslReserva)"
        SQL = SQL & " VALUES ("
        SQL = SQL & "1,"
        SQL = SQL & "1,"
        SQL = SQL & "17,"
        ' The name goes through CR_fCheckTexto before it is placed inside the quoted SQL literal.
        SQL = SQL & "'" & CR77Lib.oLib.CR_fCheckTexto(dNomeLotacao) & "',NULL)"
        CR77LibLogin.HSIS.BDConexao.Execute(SQL, , -1)
        CR_f76LotacaoIncluiEstrutBasica = True

CR_f76LotacaoIncluiEstrutBasica_Exit:
        Exit Function

CR_f76LotacaoIncluiEstrutBasica_Error:
        Dim resp As Short
        resp = CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Inclui Estrutura Basica de Lotação", 0)
        CR_f76LotacaoIncluiEstrutBasica = False
        Resume CR_f76LotacaoIncluiEstrutBasica_Exit
    End Function

    ''' <summary>
    ''' Builds the input mask, with every position as "#" and segments joined by an escaped dot.
    ''' Widths 2, 3 and 1 give "##\.###\.#" once the trailing separator is removed.
    ''' </summary>
    Public Function CR_f76LotacaoMascara() As String
        Dim SQL As String
        Dim rs As ADODB.Recordset
        Dim wMasc As String

        On Error GoTo CR_f76LotacaoFormato_Error

        SQL = "SELECT * FROM ESTRUTURA_LOTACAO ORDER BY eslLotacaoNroSeql ASC"
        wMasc = ""
        rs = CR77LibLogin.HSIS.BDConexao.Execute(SQL, , 0)
        Do While Not rs.EOF
            wMasc = wMasc & String6(rs.Fields("eslLotacaoQtdePos").Value, "#") & "\."
            rs.MoveNext()
        Loop
        If Right(wMasc, 2) = "\." Then wMasc = Left(wMasc, Len6(wMasc) - 2)

CR_f76LotacaoFormato_Exit:
        CR_f76LotacaoMascara = wMasc
        If Not rs Is Nothing Then rs.Close()
        rs = Nothing
        Exit Function

CR_f76LotacaoFormato_Error:
        wMasc = ""
        Resume CR_f76LotacaoFormato_Exit
    End Function

    ''' <summary>
    ''' Returns the name of segment pNroParam, or "" when no segment has that sequence number or the
    ''' query fails.
    ''' </summary>
    Public Function CR_f76LotacaoNomePosicao(ByVal pNroParam As Short) As String
        Dim SQL As String
        Dim rs As ADODB.Recordset
        On Error GoTo CR_f76LotacaoNomePosicao_Error
        SQL = "SELECT * FROM ESTRUTURA_LOTACAO "
        SQL = SQL & " WHERE eslLotacaoNroSeql=" & pNroParam
        rs = CR77LibLogin.HSIS.BDConexao.Execute(SQL, , 0)
        If rs.EOF Then
            CR_f76LotacaoNomePosicao = ""
        Else
            CR_f76LotacaoNomePosicao = rs.Fields("eslLotacaoDenominacao").Value
        End If

CR_f76LotacaoNomePosicao_Exit:
        If Not rs Is Nothing Then
            rs.Close()
        End If
        rs = Nothing
        Exit Function

CR_f76LotacaoNomePosicao_Error:
        CR_f76LotacaoNomePosicao = ""
        Resume CR_f76LotacaoNomePosicao_Exit
    End Function

    ''' <summary>
    ''' Returns the last character position covered by segment pNroParam, computed as start + width
    ''' - 1. A segment starting at 4 with width 3 ends at 6. It returns 0 when the segment is
    ''' missing or on error.
    ''' </summary>
    Public Function CR_f76LotacaoNroPosicoes(ByVal pNroParam As Short) As Short
        Dim SQL As String = ""
        Dim rs As ADODB.Recordset

        On Error GoTo CR_f76LotacaoFormato_Error
        SQL = "SELECT * FROM ESTRUTURA_LOTACAO "
        SQL = SQL & " WHERE eslLotacaoNroSeql=" & pNroParam

        rs = CR77LibLogin.HSIS.BDConexao.Execute(SQL, , 0)

        If rs.EOF Then
            CR_f76LotacaoNroPosicoes = 0
        Else
            CR_f76LotacaoNroPosicoes = rs.Fields("eslLotacaoPosInic").Value + (rs.Fields("eslLotacaoQtdePos").Value - 1)
        End If

CR_f76LotacaoFormato_Exit:
        If Not rs Is Nothing Then
            rs.Close()
        End If
        rs = Nothing
        Exit Function

CR_f76LotacaoFormato_Error:
        CR_f76LotacaoNroPosicoes = 0
        Resume CR_f76LotacaoFormato_Exit
    End Function

    ''' <summary>
    ''' Returns the highest segment sequence number, which equals the segment count only when the
    ''' numbers run from 1 with no gaps.
    ''' </summary>
    Public Function CR_f76LotacaoNroQuebras() As Short
        Dim SQL As String
        Dim rs As ADODB.Recordset

        On Error GoTo CR_f76LotacaoFormato_Error
        SQL = "SELECT MAX(eslLotacaoNroSeql) AS M FROM ESTRUTURA_LOTACAO "

        rs = CR77LibLogin.HSIS.BDConexao.Execute(SQL, , 0)
        If rs.EOF Then
            CR_f76LotacaoNroQuebras = 0
        Else
            ' MAX over an empty table yields one row with a null value. "0" & null gives "0",
            ' which converts to 0, and a value of 3 gives "03", which converts to 3.
            CR_f76LotacaoNroQuebras = 0 & rs.Fields("M").Value
        End If

CR_f76LotacaoFormato_Exit:
        If Not rs Is Nothing Then
            rs.Close()
        End If
        rs = Nothing
        Exit Function

CR_f76LotacaoFormato_Error:
        CR_f76LotacaoNroQuebras = 0
        Resume CR_f76LotacaoFormato_Exit
    End Function

    ''' <summary>
    ''' Returns 1 and fills pPosIni and pQtdePos when segment pNroParam exists. Otherwise it returns
    ''' 0 and sets both outputs to 0.
    ''' </summary>
    Public Function CR_f76LotacaoPosInicQtde(ByVal pNroParam As Short, ByRef pPosIni As Short, ByRef pQtdePos As Short) As Short
        Dim SQL As String = ""
        Dim rs As ADODB.Recordset

        On Error GoTo CR_f76LotacaoPosInicQtde_Error
        SQL = "SELECT * FROM ESTRUTURA_LOTACAO "
        SQL = SQL & " WHERE eslLotacaoNroSeql=" & pNroParam

        rs = CR77LibLogin.HSIS.BDConexao.Execute(SQL, , 0)

        If rs.EOF Then
            CR_f76LotacaoPosInicQtde = 0
            pPosIni = 0
            pQtdePos = 0
        Else
            CR_f76LotacaoPosInicQtde = 1
            pPosIni = rs.Fields("eslLotacaoPosInic").Value
            pQtdePos = rs.Fields("eslLotacaoQtdePos").Value
        End If

CR_f76LotacaoPosInicQtde_Exit:
        If Not rs Is Nothing Then
            rs.Close()
        End If
        rs = Nothing
        Exit Function

CR_f76LotacaoPosInicQtde_Error:
        CR_f76LotacaoPosInicQtde = 0
        Resume CR_f76LotacaoPosInicQtde_Exit
    End Function

    ''' <summary>
    ''' Sums the widths of all segments. Widths 2, 3 and 1 give 6, and an empty table gives 0
    ''' through the same "0" &amp; null conversion.
    ''' </summary>
    Public Function CR_f76LotacaoTotalPosicoes() As Short
        Dim SQL As String
        Dim rs As ADODB.Recordset

        On Error GoTo CR_f76LotacaoFormato_Error
        SQL = "SELECT SUM(eslLotacaoQtdePos) AS S FROM ESTRUTURA_LOTACAO"

        rs = CR77LibLogin.HSIS.BDConexao.Execute(SQL, , 0)

        If rs.EOF Then
            CR_f76LotacaoTotalPosicoes = 0
        Else
            ' ADO field lookup ignores case, so "s" finds the column aliased S.
            CR_f76LotacaoTotalPosicoes = 0 & rs.Fields("s").Value
        End If

CR_f76LotacaoFormato_Exit:
        If Not rs Is Nothing Then
            rs.Close()
        End If
        rs = Nothing
        Exit Function

CR_f76LotacaoFormato_Error:
        CR_f76LotacaoTotalPosicoes = 0
        Resume CR_f76LotacaoFormato_Exit
    End Function

    ''' <summary>
    ''' Returns ChaveAcesso for mvarNroModulo. It gives 0 when the module has no row or MITADEX.MOD
    ''' is missing, and -1 on any other error.
    ''' </summary>
    Public Function CR_f76ModuloLiberado() As Integer
        Dim SQL As String
        Dim rs As ADODB.Recordset
        Dim vLibRot As Boolean
        Dim vNro As Short
        Dim vLinha As String
        Dim mModulo As String
        Dim mChave As String

        On Error GoTo CR_f76ModuloLiberado_Error

        SQL = "SELECT * FROM SIS_MODULO_LIBERADO "
        vLibRot = False
        vNro = -1
        vLinha = ""
        mModulo = ""
        mChave = ""
        ' The result stays -1 until the seeding step finishes, so an unexpected error while
        ' reading the file or inserting returns -1.
        CR_f76ModuloLiberado = -1

        rs = CR77LibLogin.HSIS.BDConexao.Execute(SQL, , 0)
        ' Seeding from MITADEX.MOD only happens when SIS_MODULO_LIBERADO is empty. Once it holds
        ' any row, the file is never read again.
        If rs.EOF Then
            ' vNro stays -1 unless the file path is reached, and the exit code uses that sentinel
            ' to decide whether to close a file.
            vNro = FreeFile6(0)
            FileOpen6(vNro, CR77LibLogin.HSIS.DiretorioRoot & "MITADEX.MOD", OpenMode.Input, OpenAccess.Default, OpenShare.Default, -1)
            Do While Not EOF6(vNro)
                vLinha = FileLineInput6(vNro)
                ' Lines starting with "#" are skipped. Every other line is read as "module = key".
                If Left(vLinha, 1) <> "#" Then
                    mModulo = Trim(Left(vLinha, InStr(vLinha, "=") - 1))
                    ' Prefixing "0" makes an empty key become 0 in the INSERT, and otherwise only
                    ' adds a leading zero. For the line "7 = 123", mModulo is "7" and mChave is
                    ' "0123".
                    mChave = "0" & Trim(Mid(vLinha, InStr(vLinha, "=") + 1))
                    ' Only these six module numbers are copied into the table. Entries for other
                    ' numbers in the file are ignored, and if none of them appears, vLibRot stays
                    ' False and the function returns 0 without a lookup.
                    If mModulo = "2" OrElse mModulo = "5" OrElse mModulo = "7" OrElse mModulo = "8" OrElse mModulo = "10" OrElse mModulo = "15" Then
                        SQL = "INSERT INTO SIS_MODULO_LIBERADO VALUES(" & mModulo & "," & mChave & " )"
                        CR77LibLogin.HSIS.BDConexao.Execute(SQL, , -1)
                        vLibRot = True
                    End If
                    DoEvents6()
                End If
            Loop
        Else
            vLibRot = True
        End If

        ' From here on, a module with no row gives 0 instead of -1.
        CR_f76ModuloLiberado = 0
        If vLibRot Then
            SQL = "SELECT ChaveAcesso FROM SIS_MODULO_LIBERADO "
            SQL = SQL & " WHERE NroModulo = " & mvarNroModulo
            rs = CR77LibLogin.HSIS.BDConexao.Execute(SQL, , 0)
            If Not rs.EOF Then
                CR_f76ModuloLiberado = rs.Fields("ChaveAcesso").Value
            End If
        End If

CR_f76ModuloLiberado_Exit:
        If Not rs Is Nothing Then
            rs.Close()
        End If
        rs = Nothing
        If Not vNro = -1 Then FileClose6(vNro)
        Exit Function

CR_f76ModuloLiberado_Error:
        ' Error 53 is "file not found": a missing MITADEX.MOD counts as not licensed and shows no
        ' message.
        If Err.Number = 53 Then
            CR_f76ModuloLiberado = 0
            Resume CR_f76ModuloLiberado_Exit
        End If
        Dim resp As Short
        resp = CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Liberação do Módulo", 0)
        CR_f76ModuloLiberado = -1
        Resume CR_f76ModuloLiberado_Exit
    End Function

    ''' <summary>
    ''' Returns True when the person is a candidate in a different selection process for the same
    ''' lotação and cargo that starts after pDataInicio. It returns False when there is no such
    ''' process or on any error, and no message is shown.
    ''' </summary>
    Public Function CR_f76PartOutrProcSeletivo(ByVal pCodProcSeletivo As String, ByVal pDataInicio As String, ByVal pCodPessoa As Integer, ByVal pCodLotacao As String, ByVal pCodcargo As String) As Boolean

        Dim SQL As String
        Dim rs As ADODB.Recordset

        On Error GoTo CR_f76PartOutrProcSeletivo_err

        SQL = "SELECT * FROM RES_PROC_SELETIVO, RES_PROC_CANDIDATO"
        CR_f76PartOutrProcSeletivo = False
        SQL = SQL & " WHERE pslCodProcSeletivo = cnpCodProcesso"
        SQL = SQL & " AND cnpCodPessoa = " & pCodPessoa
        SQL = SQL & " AND pslCodProcSeletivo <> '" & Replace(pCodProcSeletivo, "'", "''") & "'"
        ' This date is formatted by HSIS.BDClasse, while the other methods here use mvarTipoBanco.
        SQL = SQL & " AND pslDataInicio > " & CR77Lib.oLib.CR_FormatData(pDataInicio, CR77LibLogin.HSIS.BDClasse)
        SQL = SQL & " AND pslCodLotacao = '" & Replace(pCodLotacao, "'", "''") & "'"
        SQL = SQL & " AND pslCodcargo = '" & Replace(pCodcargo, "'", "''") & "'"
        SQL = SQL & " ORDER BY pslDataInicio DESC"

        rs = CR77LibLogin.HSIS.BDConexao.Execute(SQL, , 0)

        CR_f76PartOutrProcSeletivo = False
        If Not rs.EOF Then
            CR_f76PartOutrProcSeletivo = True
        End If
CR_f76PartOutrProcSeletivo_exit:
        If Not rs Is Nothing Then
            rs.Close()
        End If
        rs = Nothing
        Exit Function

CR_f76PartOutrProcSeletivo_err:
        CR_f76PartOutrProcSeletivo = False
        Resume CR_f76PartOutrProcSeletivo_exit
    End Function

    ''' <summary>
    ''' Moves a bank/agency between groups in BANCO_GRUPO: it links the agency to pGrupoBanco if
    ''' that link is missing, then removes its link to pGrupoBancoAnt. Going from 3 to 5 makes sure
    ''' (5, agency) exists and deletes (3, agency). Going from 3 to 0 only deletes, and going from 5
    ''' to 5 only makes sure the link exists. It returns 0 on success and -1 on error.
    ''' </summary>
    Public Function CR_f76SalvaCodGrupoBanco(ByVal pCodBcoAg As String, ByVal pGrupoBanco As Short, ByVal pGrupoBancoAnt As Short) As Short
        Dim rs As ADODB.Recordset
        Dim SQL As String = ""

        On Error GoTo CR_f76SalvaCodGrupoBanco_err

        CR_f76SalvaCodGrupoBanco = 0

        ' Group 0 means "no group", so no row is inserted for it.
        If pGrupoBanco <> 0 Then
            SQL = "SELECT * FROM BANCO_GRUPO"
            SQL = SQL & " WHERE "
            SQL = SQL & " bcgCodAgrup =" & pGrupoBanco
            SQL = SQL & " AND bcgCodBancoAgencia ='" & Replace(pCodBcoAg, "'", "''") & "'"

            rs = CR77LibLogin.HSIS.BDConexao.Execute(SQL, , 0)

            ' Checking before inserting keeps a repeated save from adding a duplicate link.
            If rs.EOF Then

                SQL = "INSERT INTO BANCO_GRUPO "
                SQL = SQL & "("
                SQL = SQL & "bcgCodAgrup, "
                SQL = SQL & "bcgCodBancoAgencia"
                SQL = SQL & ")"

                SQL = SQL & " VALUES "
                SQL = SQL & "("
                SQL = SQL & pGrupoBanco & ", "
                SQL = SQL & "'" & Replace(pCodBcoAg, "'", "''") & "'"
                SQL = SQL & ")"
                CR77LibLogin.HSIS.BDConexao.Execute(SQL, , -1)

            End If
        End If

        ' The old link is deleted only after the new one is in place, and only when the group
        ' actually changed, so the same group is never inserted and then deleted.
        If pGrupoBancoAnt <> 0 And Not pGrupoBancoAnt = pGrupoBanco Then
            SQL = "DELETE FROM BANCO_GRUPO"
            SQL = SQL & " WHERE "
            SQL = SQL & "bcgCodAgrup = " & pGrupoBancoAnt
            SQL = SQL & " AND "
            SQL = SQL & "bcgCodBancoAgencia='" & Replace(pCodBcoAg, "'", "''") & "'"
            CR77LibLogin.HSIS.BDConexao.Execute(SQL, , -1)
        End If

CR_f76SalvaCodGrupoBanco_exit:
        If Not rs Is Nothing Then rs.Close()
        rs = Nothing
        Exit Function

CR_f76SalvaCodGrupoBanco_err:
        Dim resp As Short
        resp = CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Salva Grupo Banco", 0)
        CR_f76SalvaCodGrupoBanco = -1
        Resume CR_f76SalvaCodGrupoBanco_exit
    End Function

    ''' <summary>
    ''' Sets day-month-year date handling on the session of the given connection, so it has to run
    ''' on each new connection before date literals are sent. For database types other than Oracle
    ''' and Postgres it sends nothing and returns True.
    ''' </summary>
    Public Function CR_f76SetBDFormatoData(ByRef pCnx As ADODB.Connection, ByVal pBDTipo As Short) As Boolean

        On Error GoTo CR_f76SetBDFormatoData_Err

        CR_f76SetBDFormatoData = True

        Select Case pBDTipo
            Case CR77Lib.oLib.enumTipoBanco.Oracle
                ' NLS_DATE_FORMAT applies to the current Oracle session only.
                pCnx.Execute("ALTER SESSION SET NLS_DATE_FORMAT='DD-MM-YYYY'", , -1)
                Exit Function
            Case CR77Lib.oLib.enumTipoBanco.Postgres
                ' The European DateStyle makes Postgres read the day before the month in ambiguous
                ' dates.
                pCnx.Execute("SET DateStyle='European'", , -1)
                Exit Function
        End Select

CR_f76SetBDFormatoData_Exit:
        Exit Function

CR_f76SetBDFormatoData_Err:
        CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 16, "Set BD DateFormat")
        CR_f76SetBDFormatoData = False
    End Function


    ''' <summary>
    ''' Writes the education-level code for one person. It returns True after the UPDATE runs, even
    ''' when no row matches, and False only when an error occurs, after a message is shown.
    ''' </summary>
    Public Function CR_f76SetGrauInstrucao(ByVal pCodPessoa As Integer, ByVal pCodGrauInstr As String) As Boolean
        Dim SQL As String

        On Error GoTo CR_f76SetGrauInstrucao_Error

        SQL = "UPDATE PESSOA_FISICA"
        CR_f76SetGrauInstrucao = False
        SQL = SQL & " SET pfiGrauInstrucao = '" & Replace(pCodGrauInstr, "'", "''") & "'"
        SQL = SQL & " WHERE pfiCodPessoa = " & pCodPessoa

        CR77LibLogin.HSIS.BDConexao.Execute(SQL, , -1)

        CR_f76SetGrauInstrucao = True

CR_f76SetGrauInstrucao_Exit:
        Exit Function

CR_f76SetGrauInstrucao_Error:
        Dim resp As Short
        resp = CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Atualiza Grau de Instrução", 0)
        Resume CR_f76SetGrauInstrucao_Exit
    End Function

    ''' <summary>
    ''' Writes a new acquisition-period date for one person. The date text is formatted for
    ''' mvarTipoBanco by CR_FormatDataEdit, and the function returns False only on error.
    ''' </summary>
    Public Function CR_f76SetNovoPerAqs(ByVal pCodPessoa As Integer, ByVal pDtPerAqs As String) As Boolean
        Dim SQL As String

        On Error GoTo CR_f76SetNovoPerAqs_Error

        SQL = "UPDATE PESSOA_FIS_FUNC"
        CR_f76SetNovoPerAqs = False
        SQL = SQL & " SET pffPerAquisitivo = " & CR77Lib.oLib.CR_FormatDataEdit(pDtPerAqs, mvarTipoBanco, "")
        SQL = SQL & " WHERE pffCodPessoa = " & pCodPessoa

        CR77LibLogin.HSIS.BDConexao.Execute(SQL, , -1)

        CR_f76SetNovoPerAqs = True

CR_f76SetNovoPerAqs_Exit:
        Exit Function

CR_f76SetNovoPerAqs_Error:
        Dim resp As Short
        resp = CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Altera Per. Aquisitivo", 0)
        Resume CR_f76SetNovoPerAqs_Exit
    End Function

    ''' <summary>
    ''' Stores the benefit point count for one person. The result is False only when the UPDATE
    ''' raises an error, and a person with no row still gives True.
    ''' </summary>
    Public Function CR_f76SetNroPontosBeneficio(ByVal pCodPessoa As Integer, ByVal pNroPontos As Short) As Boolean
        Dim SQL As String

        On Error GoTo CR_f76SetNroPontosBeneficio_Error

        SQL = "UPDATE PESSOA_FIS_FUNC" & " SET pffNroPontosBeneficio= " & pNroPontos
        CR_f76SetNroPontosBeneficio = False
        SQL = SQL & " WHERE pffCodPessoa = " & pCodPessoa

        CR77LibLogin.HSIS.BDConexao.Execute(SQL, , -1)

        CR_f76SetNroPontosBeneficio = True

CR_f76SetNroPontosBeneficio_Exit:
        Exit Function

CR_f76SetNroPontosBeneficio_Error:
        Dim resp As Short
        resp = CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Número de Pontos (Benefício)", 0)
        Resume CR_f76SetNroPontosBeneficio_Exit
    End Function

End Class
