Imports VBLibrary
Imports VBLibrary.VB6Methods
Imports CR77Lib.oLib
Imports CR77Lib.oErr

''' <summary>
''' Holds one PARAMCALC row, the calculation settings of one payroll run: its key, its dates, the
''' closed flag and three blocks of agreement and law details (unsuffixed, 1 and 2). Retorno reports
''' the outcome of the last operation.
''' </summary>
Friend Class oSelecFolhas
    Implements System.IDisposable

    ''' <summary>
    ''' Connection given through BD. Every query in the class runs on it. Only MontaSet checks for
    ''' Nothing before use; the other methods call Execute on it directly, so BD must be set before
    ''' any of them.
    ''' </summary>
    Private mvarCn As ADODB.Connection = Nothing
    ''' <summary>
    ''' Recordset opened by MontaSet and kept between calls. sMoveDados reads its current row,
    ''' LeProximo advances it, and FechaSet or Dispose closes it. At most one is held at a time,
    ''' because MontaSet closes the previous one first.
    ''' </summary>
    Private mvarDset As ADODB.Recordset = Nothing
    ''' <summary>
    ''' Status of the last operation. MontaSet, LeProximo, sMoveDados, Salva, Salva2 and Exclui set
    ''' it; CarregaFolhas, CarregaFolhas2 and FechaSet leave it unchanged. The codes in use are 0,
    ''' 1, 2, 15 and 45, and 45 means opposite things in Salva and Salva2.
    ''' </summary>
    Private mvarRetorno As Short
    ''' <summary>
    ''' True makes MontaSet read a period of runs; False makes it read one run by the full key.
    ''' Assigning BD sets it to True.
    ''' </summary>
    Private mvarTotalSet As Boolean
    ''' <summary>
    ''' Passed to every date formatting call. The value 2 also turns off the transaction in Exclui.
    ''' </summary>
    Private mvarTipoBanco As Short

    'Atributos da Tabela
    Private mpclCodEmpresa As String = ""
    ''' <summary>
    ''' Run code. It is one of the six key columns and is also the join column to TIPOFOLHA in
    ''' MontaSet. In period mode it is the only run filter apart from ValidFolha.
    ''' </summary>
    Private mpclCodFolha As String = ""
    ''' <summary>
    ''' Competence as a YYYYMM number, for example 202403. MontaSet splits it by position into year
    ''' and month.
    ''' </summary>
    Private mpclDataCompetencia As Integer
    ''' <summary>
    ''' Date fields are Object, so each can hold a date read from the database or "" when absent. ""
    ''' is written back as NULL.
    ''' </summary>
    Private mpclDtInicVigencia As Object
    ''' <summary>
    ''' Not part of the PARAMCALC key, so Salva never matches on it. Exclui uses it to match
    ''' MEMORIA_CALCULO and MOVIMENTO rows by end date.
    ''' </summary>
    Private mpclDtFimVigencia As Object
    ''' <summary>
    ''' Key column. The exact-mode read, Salva, Salva2 and Exclui all match on it, while period mode
    ''' ignores it. MOVIMENTO deletion does not use it either.
    ''' </summary>
    Private mpclCaracFolha As Short
    ''' <summary>
    ''' Key column used as a filter in both MontaSet modes and in every write and delete of
    ''' PARAMCALC. It is written as a bare number literal.
    ''' </summary>
    Private mpclValidFolha As Short
    ''' <summary>
    ''' Payment date. A blank value is written as NULL by both Salva branches and by Salva2, and a
    ''' NULL column is read back as "".
    ''' </summary>
    Private mpclDataPagto As Object
    ''' <summary>
    ''' Handled like DataPagto: blank becomes NULL on write, and NULL becomes "" on read.
    ''' </summary>
    Private mpclDataCompetComplem As Object

    'Campos virtuais refentes aos dados em extenso
    Private mpclReserva As String = ""

    ''' <summary>
    ''' FolhaFechada and CodFolhaAprop have no columns of their own; they are packed into pclReserva
    ''' with the free text.
    ''' </summary>
    Private mpclRsvFechada As Boolean

    'Folha que foi aproveitada os dados
    Private mpclRsvCdFolApr As String = ""

    'Denominação da rotina da folha
    Private mvarDenomRotina As String = ""

    'Tipo da Folha
    Private mvarTipoFolha As Short

    ' guarda cod empresa como esta na tela para o caso
    ' de alterar o codigo, antes de dar o update
    ' para saber que tipo de update fazer
    Private mpclCodEmpresaLocal As String = ""
    ''' <summary>
    ''' Defaults to 0, so period mode uses only the lower month bound until SetParcial is given 1.
    ''' </summary>
    Private mvarSetParcial As Short ' parametro Get set na tela A

    'parametros extras salvos nas PARAMCALC
    Private mpclESTpAcordo As Short
    ''' <summary>
    ''' Start of the unsuffixed agreement and law block. Its Object dates follow the same rule as
    ''' the main dates: "" is written as NULL and NULL is read as "". Salva and Salva2 both write
    ''' this block.
    ''' </summary>
    Private mpclESDtAcordo As Object
    Private mpclESDtEfAcConv As Object
    Private mpclESDscAcConv As String = ""
    Private mpclESDtLei As Object
    Private mpclESNrLei As String = ""
    Private mpclESDtEfLei As Object
    Private mpclESCodFolhaCons As String = ""
    ''' <summary>
    ''' Written unquoted as a number, with no NULL branch. A NULL column is read as 0 and is then
    ''' saved back as 0.
    ''' </summary>
    Private mpclESDataCompetenciaCons As Integer
    ''' <summary>
    ''' Object date. A blank value after Trim becomes NULL in both Salva branches.
    ''' </summary>
    Private mpclESInicVigenciaCons As Object
    Private mpclESCaracFolhaCons As Short
    Private mpclESValidFolhaCons As Short
    Private mpclEScompAcConv As String = ""
    ''' <summary>
    ''' Numeric flag written as a bare number. NULL is read back as 0.
    ''' </summary>
    Private mpclESremunSuc As Short
    ''' <summary>
    ''' Free text, always written as a quoted literal. It is therefore stored as an empty string
    ''' rather than NULL when blank.
    ''' </summary>
    Private mpclESSindAcordo As String = ""

    ''' <summary>
    ''' Block 1 repeats the unsuffixed block column for column. Salva inserts and updates it, but
    ''' Salva2 leaves its columns out.
    ''' </summary>
    Private mpclESCodFolhaCons1 As String = ""
    Private mpclESDataCompetenciaCons1 As Integer
    Private mpclESInicVigenciaCons1 As Object
    Private mpclESCaracFolhaCons1 As Short
    Private mpclESValidFolhaCons1 As Short
    Private mpclESTpAcordo1 As Short
    Private mpclESDtAcordo1 As Object
    Private mpclESDtEfAcConv1 As Object
    Private mpclEScompAcConv1 As String = ""
    Private mpclESremunSuc1 As Short
    Private mpclESDscAcConv1 As String = ""
    Private mpclESDtLei1 As Object
    Private mpclESNrLei1 As String = ""
    Private mpclESDtEfLei1 As Object
    Private mpclESSindAcordo1 As String = ""
    ' Campos campos acordo/convencao coletiva 2
    Private mpclESCodFolhaCons2 As String = ""
    ''' <summary>
    ''' Block 2 follows block 1's layout and handling exactly. Salva writes it and Salva2 does not.
    ''' </summary>
    Private mpclESDataCompetenciaCons2 As Integer
    Private mpclESInicVigenciaCons2 As Object
    Private mpclESCaracFolhaCons2 As Short
    Private mpclESValidFolhaCons2 As Short
    Private mpclESTpAcordo2 As Short
    Private mpclESDtAcordo2 As Object
    Private mpclESDtEfAcConv2 As Object
    Private mpclEScompAcConv2 As String = ""
    Private mpclESremunSuc2 As Short
    Private mpclESDscAcConv2 As String = ""
    Private mpclESDtLei2 As Object
    Private mpclESNrLei2 As String = ""
    Private mpclESDtEfLei2 As Object
    Private mpclESSindAcordo2 As String = ""
    ' parametro para nao excluir a tabela movimento
    ' Usuario END VEM DA tela
    Private mNaoPodeExclMovim As Boolean

    Public Property ESCodFolhaCons() As String
        Get
            ' Reference run code for the unsuffixed block. It is written as quoted text through
            ' fSqlTexto and is read back as "" when NULL.
            ESCodFolhaCons = mpclESCodFolhaCons
        End Get
        Set(ByVal Value As String)
            mpclESCodFolhaCons = Value
        End Set
    End Property

    Public Property ESCodFolhaCons1() As String
        Get
            ESCodFolhaCons1 = mpclESCodFolhaCons1
        End Get
        Set(ByVal Value As String)
            mpclESCodFolhaCons1 = Value
        End Set
    End Property

    Public Property ESCodFolhaCons2() As String
        Get
            ESCodFolhaCons2 = mpclESCodFolhaCons2
        End Get
        Set(ByVal Value As String)
            mpclESCodFolhaCons2 = Value
        End Set
    End Property

    Public Property EScompAcConv() As String
        Get
            EScompAcConv = mpclEScompAcConv
        End Get
        Set(ByVal Value As String)
            mpclEScompAcConv = Value
        End Set
    End Property

    Public Property ESDataCompetenciaCons() As Integer
        Get
            ' Integer competence of the reference run. Both Salva branches write it unquoted.
            ESDataCompetenciaCons = mpclESDataCompetenciaCons
        End Get
        Set(ByVal Value As Integer)
            mpclESDataCompetenciaCons = Value
        End Set
    End Property

    Public Property ESInicVigenciaCons() As Object
        Get
            ' Object date. It is "" or a database value after sMoveDados, and Salva writes "" as
            ' NULL.
            ESInicVigenciaCons = mpclESInicVigenciaCons
        End Get
        Set(ByVal Value As Object)
            mpclESInicVigenciaCons = Value
        End Set
    End Property

    Public Property ESCaracFolhaCons() As Short
        Get
            ESCaracFolhaCons = mpclESCaracFolhaCons
        End Get
        Set(ByVal Value As Short)
            mpclESCaracFolhaCons = Value
        End Set
    End Property

    Public Property ESremunSuc() As Short
        Get
            ESremunSuc = mpclESremunSuc
        End Get
        Set(ByVal Value As Short)
            mpclESremunSuc = Value
        End Set
    End Property

    Public Property ESValidFolhaCons() As Short
        Get
            ESValidFolhaCons = mpclESValidFolhaCons
        End Get
        Set(ByVal Value As Short)
            mpclESValidFolhaCons = Value
        End Set
    End Property

    Public Property ESDtEfAcConv() As Object
        Get
            ESDtEfAcConv = mpclESDtEfAcConv
        End Get
        Set(ByVal Value As Object)
            mpclESDtEfAcConv = Value
        End Set
    End Property

    Public Property ESDscAcConv() As String
        Get
            ESDscAcConv = mpclESDscAcConv
        End Get
        Set(ByVal Value As String)
            mpclESDscAcConv = Value
        End Set
    End Property

    Public Property ESDtLei() As Object
        Get
            ESDtLei = mpclESDtLei
        End Get
        Set(ByVal Value As Object)
            mpclESDtLei = Value
        End Set
    End Property

    Public Property ESNrLei() As String
        Get
            ESNrLei = mpclESNrLei
        End Get
        Set(ByVal Value As String)
            mpclESNrLei = Value
        End Set
    End Property

    Public Property ESDtEfLei() As Object
        Get
            ESDtEfLei = mpclESDtEfLei
        End Get
        Set(ByVal Value As Object)
            mpclESDtEfLei = Value
        End Set
    End Property

    ''' <summary>
    ''' Set this to the company code shown on screen before an update through Salva. It starts as
    ''' "", so unless it is set, an update with any non-empty CodEmpresa writes only pclReserva.
    ''' </summary>
    Public WriteOnly Property CodEmpresaLocal() As String
        Set(ByVal Value As String)
            mpclCodEmpresaLocal = Value
        End Set
    End Property

    ''' <summary>
    ''' True keeps MOVIMENTO rows when Exclui runs.
    ''' </summary>
    Public WriteOnly Property NaoPodeExclMovim() As Boolean
        Set(ByVal Value As Boolean)
            mNaoPodeExclMovim = Value
        End Set
    End Property

    Public Property CodEmpresa() As String
        Get
            ' Company code. It filters PARAMCALC in every query, and also MOVIMENTO in Exclui.
            ' sMoveDados overwrites it from the row it loads, so after LeProximo it names the
            ' current row's company.
            CodEmpresa = mpclCodEmpresa
        End Get
        Set(ByVal Value As String)
            mpclCodEmpresa = Value
        End Set
    End Property

    Public Property CodFolha() As String
        Get
            CodFolha = mpclCodFolha
        End Get
        Set(ByVal Value As String)
            mpclCodFolha = Value
        End Set
    End Property

    Public Property DataCompetencia() As Integer
        Get
            ' In Salva, Salva2 and Exclui this value is matched exactly. In MontaSet period mode
            ' it only sets the month window, and 0 removes the window.
            DataCompetencia = mpclDataCompetencia
        End Get
        Set(ByVal Value As Integer)
            mpclDataCompetencia = Value
        End Set
    End Property

    Public Property DtInicVigencia() As Object
        Get
            ' Part of the key. In WHERE clauses it is formatted with CR_FormatData. On insert it
            ' is formatted with CR_FormatDataEdit and has no blank-to-NULL branch, unlike the
            ' other dates.
            DtInicVigencia = mpclDtInicVigencia
        End Get
        Set(ByVal Value As Object)
            mpclDtInicVigencia = Value
        End Set
    End Property

    Public Property DtFimVigencia() As Object
        Get
            ' Used by Exclui as an exact match on the end date in MEMORIA_CALCULO and MOVIMENTO.
            ' It must therefore hold the value that sMoveDados loaded for the run being deleted.
            DtFimVigencia = mpclDtFimVigencia
        End Get
        Set(ByVal Value As Object)
            mpclDtFimVigencia = Value
        End Set
    End Property

    ''' <summary>
    ''' Only the value 1 adds the upper month bound in MontaSet period mode.
    ''' </summary>
    Public WriteOnly Property SetParcial() As Short

        Set(ByVal Value As Short)
            mvarSetParcial = Value
        End Set

    End Property

    Public Property CaracFolha() As Short
        Get
            ' The exact-mode read and all writes match on this value. The period-mode query leaves
            ' it unfiltered, so one MontaSet can return runs with different CaracFolha values.
            CaracFolha = mpclCaracFolha
        End Get
        Set(ByVal Value As Short)
            mpclCaracFolha = Value
        End Set
    End Property

    Public Property ESTpAcordo() As Short
        Get
            ESTpAcordo = mpclESTpAcordo
        End Get
        Set(ByVal Value As Short)
            mpclESTpAcordo = Value
        End Set
    End Property

    Public Property ValidFolha() As Short
        Get
            ValidFolha = mpclValidFolha
        End Get
        Set(ByVal Value As Short)
            mpclValidFolha = Value
        End Set
    End Property

    Public Property DataPagto() As Object
        Get
            DataPagto = mpclDataPagto
        End Get
        Set(ByVal Value As Object)
            mpclDataPagto = Value
        End Set
    End Property

    Public Property ESDtAcordo() As Object
        Get
            ESDtAcordo = mpclESDtAcordo
        End Get
        Set(ByVal Value As Object)
            mpclESDtAcordo = Value
        End Set
    End Property

    Public Property DataCompetComplem() As Object
        Get
            DataCompetComplem = mpclDataCompetComplem
        End Get
        Set(ByVal Value As Object)
            mpclDataCompetComplem = Value
        End Set
    End Property

    ''' <summary>
    ''' Free text after the first five characters of pclReserva. After MontaSet finds nothing, it
    ''' holds the SQL text instead.
    ''' </summary>
    Public Property Reserva() As String
        Get
            Reserva = mpclReserva
        End Get
        Set(ByVal Value As String)
            mpclReserva = Value
        End Set
    End Property


    ' <summary>Denominação da rotina da folha</summary>
    Public ReadOnly Property DenomRotina() As String
        Get
            ' Filled only by sMoveDados from the TIPOFOLHA join column, and has no setter. Before
            ' the first successful MontaSet it is "".
            DenomRotina = mvarDenomRotina
        End Get
    End Property

    ' <summary>Tipo da Folha</summary>
    Public ReadOnly Property TipoFolha() As Short
        Get
            ' Also filled only from the TIPOFOLHA join in sMoveDados. NULL becomes 0.
            TipoFolha = mvarTipoFolha
        End Get
    End Property

    ''' <summary>
    ''' Stored in characters 2 to 5 of pclReserva, so it must be four characters long.
    ''' </summary>
    Public Property CodFolhaAprop() As String
        Get
            CodFolhaAprop = mpclRsvCdFolApr
        End Get
        Set(ByVal Value As String)
            mpclRsvCdFolApr = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored as the first character of pclReserva, "1" for True.
    ''' </summary>
    Public Property FolhaFechada() As Boolean
        Get
            FolhaFechada = mpclRsvFechada
        End Get
        Set(ByVal Value As Boolean)
            mpclRsvFechada = Value
        End Set
    End Property

    '*========================================================================*
    '*
    '*             Aqui se iniciam os metodos da Classe
    '*
    '*========================================================================*

    'BD
    Public Property BD() As ADODB.Connection
        Get
            ' Returns the same connection object that was assigned. The class never closes it,
            ' including on Dispose.
            BD = mvarCn
        End Get
        Set(ByVal Value As ADODB.Connection)
            ' Setting the connection also switches MontaSet to period mode. To read one run by its
            ' full key, TotalSet must be set to False after BD, not before.
            mvarCn = Value
            mvarTotalSet = True
        End Set
    End Property

    'Retorno
    Public ReadOnly Property Retorno() As Short
        Get
            ' Read after each call to learn the outcome. The value stays in place until the next
            ' method that sets it.
            Retorno = mvarRetorno
        End Get
    End Property

    'TotalSet
    Public WriteOnly Property TotalSet() As Boolean

        Set(ByVal Value As Boolean)
            ' False selects exact-key mode in MontaSet. Because assigning BD resets the flag to
            ' True, this setter has to be called after BD.
            mvarTotalSet = Value
        End Set

    End Property

    'TipoBanco
    Public WriteOnly Property TipoBanco() As Short

        Set(ByVal Value As Short)
            ' Passed to CR_FormatData and CR_FormatDataEdit for every date in SQL text, and also
            ' checked by Exclui. It defaults to 0, which keeps the transaction in Exclui.
            mvarTipoBanco = Value
        End Set

    End Property

    'metodos usados

    Private Function fSqlTexto(ByVal pTexto As String) As String
        ' Doubles single quotes so the text can sit inside a quoted SQL literal. Example: a'b
        ' becomes a''b.
        fSqlTexto = Replace(pTexto, "'", "''")
    End Function

    ''' <summary>
    ''' Closes and drops the recordset left by MontaSet, and does nothing when none is open.
    ''' </summary>
    Public Sub FechaSet()

        ' The Nothing test comes before Close because Close cannot be called on a missing
        ' recordset. The empty Then branch means nothing is done in that case.
        If mvarDset Is Nothing Then
        Else
            mvarDset.Close()
        End If
        ' Dropping the reference means a later LeProximo finds Nothing and returns 1, instead of
        ' moving a closed recordset.
        mvarDset = Nothing


    End Sub

    ''' <summary>
    ''' Reads PARAMCALC joined with TIPOFOLHA into the held recordset and loads the first row into
    ''' the properties. Any earlier recordset is closed first. Retorno: 0 found, 1 nothing found, 2
    ''' no connection or error.
    ''' </summary>
    Public Sub MontaSet(ByVal pEmp As String)
        Dim ssql As String
        Dim iMes As Short
        Dim iAno As Short
        ' Starting from "" lets the no-row path copy a complete SQL string into Reserva.
        ssql = ""
        ' Without a connection nothing is read and Retorno is 2, the same code used for database
        ' errors.
        If mvarCn Is Nothing Then
            ' The message box is shown directly, without CR_TrataErros, because the error handler
            ' is installed only after this check.
            MsgBox6("oSelecFolhas:Banco de Dados não informado!", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Método: MontaSet")
            mvarRetorno = 2
            Exit Sub
        End If

        ' From here on, any runtime error jumps to Trata_Erro, which reports it and sets Retorno
        ' to 2.
        On Error GoTo Trata_Erro

        If mvarDset Is Nothing Then
        Else
            ' Closing and clearing the previous recordset first means LeProximo can only walk the
            ' result of the newest query.
            mvarDset.Close()
            mvarDset = Nothing
        End If


        ' PC.* supplies every PARAMCALC column that sMoveDados reads, and the two TIPOFOLHA
        ' columns feed DenomRotina and TipoFolha. A query without them makes sMoveDados fail on
        ' the missing field and set Retorno to 2.
        ssql = "SELECT PC.*, tflDenominRotina,tflTipoFolha "

        ssql = ssql & " FROM PARAMCALC PC, TIPOFOLHA"
        ' PARAMCALC rows are filtered by CodEmpresa while TIPOFOLHA rows are filtered by pEmp, so
        ' the two can name different companies. ValidFolha filters in both modes.
        ssql = ssql & " WHERE pclCodEmpresa =" & "'" & fSqlTexto(mpclCodEmpresa) & "'"
        ' The join pairs each PARAMCALC row with its TIPOFOLHA entry by run code. A run whose code
        ' has no TIPOFOLHA row for pEmp is not returned at all.
        ssql = ssql & " AND pclCodfolha=tflCodFolha"
        ssql = ssql & " AND tflCodEmpresa=" & "'" & fSqlTexto(pEmp) & "'"
        ' ValidFolha is inserted as a bare number, so it must be set before the call. Its default
        ' of 0 matches only rows whose pclValidFolha is 0.
        ssql = ssql & " AND pclValidFolha=" & mpclValidFolha


        ' Exact mode matches the same six-column key that Salva, Salva2 and Exclui use.
        If mvarTotalSet = False Then
            ' Exact mode adds competence, run code, start date and CaracFolha. Together with the
            ' company and ValidFolha filters above, these make the full six-column key, so at most
            ' one PARAMCALC row per TIPOFOLHA match is expected.
            ssql = ssql & " AND pclDataCompetencia=" & mpclDataCompetencia
            ssql = ssql & " AND pclCodFolha=" & "'" & fSqlTexto(mpclCodFolha) & "'"
            ' The start date is formatted by CR_FormatData according to TipoBanco, the same call
            ' Salva and Exclui use in their WHERE clauses.
            ssql = ssql & " AND pclDtInicVigencia=" & oLib.CR_FormatData(mpclDtInicVigencia, mvarTipoBanco)
            ssql = ssql & " AND pclCaracFolha=" & mpclCaracFolha
        Else
            ' Period mode still limits the result to one run code. Only competence, start date and
            ' CaracFolha are opened up.
            ssql = ssql & " AND pclCodFolha=" & "'" & fSqlTexto(mpclCodFolha) & "'"
            ' A zero DataCompetencia skips both bounds, so every competence of the run code is
            ' returned.
            If mpclDataCompetencia <> 0 Then
                ' In period mode DataCompetencia is read as YYYYMM, and the lower bound is the
                ' month before it, rolling back across January. Example: 202401 gives iMes 0, so
                ' the year becomes 2023 and the bound is 202312; 202405 gives 202404.
                iMes = Val(Right(CStr(mpclDataCompetencia), 2)) - 1
                ' Left and Right assume a six-digit YYYYMM value. For 202403, Right gives "03", so
                ' iMes is 2, and Left gives "2024", so iAno is 2024; the bound becomes 202402.
                iAno = Val(Left(CStr(mpclDataCompetencia), 4))
                ' iMes is 0 only when the month digits were 01. That is the single case that needs
                ' the year to roll back.
                If iMes = 0 Then
                    iAno -= 1
                    iMes = 12
                End If
                ' The "0#" format pads the month to two digits, so the concatenation stays a
                ' six-digit YYYYMM number. Example: year 2024 and month 4 give 202404, not 20244.
                ssql = ssql & " AND pclDataCompetencia >=" & iAno & Format6(iMes, "0#", 0, 0)
                ' Any SetParcial value other than 1 leaves the window open upward. In that case
                ' every later competence of the run code is returned too.
                If mvarSetParcial = 1 Then
                    ' With SetParcial 1, an upper bound of the following month is added, rolling
                    ' into January of the next year. Example: 202412 gives 202501, so the window
                    ' is 202411 to 202501.
                    iMes = Val(Right(CStr(mpclDataCompetencia), 2))
                    ' Both parts are read again from DataCompetencia because iMes and iAno were
                    ' changed by the lower-bound step. Example: 202406 gives iMes 7 after the
                    ' increment, so the upper bound is 202407 and the window is 202405 to 202407.
                    iAno = Val(Left(CStr(mpclDataCompetencia), 4))
                    iMes = iMes + 1
                    If iMes = 13 Then
                        iAno = iAno + 1
                        iMes = 1
                    End If
                    ssql = ssql & " AND pclDataCompetencia <=" & iAno & Format6(iMes, "0#", 0, 0)
                End If
            End If


            ' Only period mode is sorted, by run code and then newest competence first. This is
            ' the order LeProximo walks.
            ssql = ssql & " ORDER BY  pclCodFolha ASC,pclDataCompetencia DESC"
        End If

        ' The returned recordset is kept in mvarDset and positioned on its first row. Execute is
        ' given options 0.
        mvarDset = mvarCn.Execute(ssql, , 0)

        ' When no rows are found, Retorno is 1 and Reserva is overwritten with the SQL text. After
        ' a failed MontaSet, Reserva does not hold a run's text.
        If mvarDset.EOF Then
            ' Retorno 1 lets callers tell "no run found" apart from error 2. The recordset stays
            ' open at EOF until FechaSet or the next MontaSet closes it.
            mvarRetorno = 1
            mpclReserva = ssql
            Exit Sub
        End If

        ' sMoveDados loads the first row and sets Retorno to 0. If reading a field fails there, it
        ' sets 2 instead.
        Call sMoveDados()

        Exit Sub

Trata_Erro:

        ' The error is reported through CR_TrataErros with the method name. Retorno 2 is set
        ' afterwards, so callers see the same code as for a missing connection.
        oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: MontaSet")
        mvarRetorno = 2
        Exit Sub


    End Sub

    '  carrega as folhas existentes no combo
    Public Sub CarregaFolhas(ByVal pEmp As String, ByVal pCbFol As VB6ComboBox)
        ' CarregaFolhas appends entries to the given combo and does not clear it first. Calling it
        ' twice on the same combo lists every run type twice.
        Dim ssql As String
        Dim rsgf As ADODB.Recordset

        ssql = ""


        On Error GoTo Trata_Erro

        ' Only the code and the name are read. No PARAMCALC rows are involved, so the list shows
        ' run types whether or not any run exists.
        ssql = "SELECT tflCodFolha,tflDenominRotina "

        ssql = ssql & " FROM TIPOFOLHA"
        ssql = ssql & " WHERE tflCodEmpresa=" & "'" & fSqlTexto(pEmp) & "'"
        ssql = ssql & " ORDER BY tflCodFolha ASC"

        ' The connection from BD is used directly, with no Nothing check before Execute.
        rsgf = mvarCn.Execute(ssql, , 0)
        ' An empty result jumps straight to the cleanup, so the recordset is still closed.
        If rsgf.EOF = True Then GoTo Fecha
        Do Until rsgf.EOF
            ' Each entry is the code, " - " and the name, in code order. Example: code "0001" with
            ' name "X" gives "0001 - X". Index -1 makes AddItem place the entry at the end of the
            ' list.
            pCbFol.AddItem(rsgf.Fields("tflCodFolha").Value & " - " & rsgf.Fields("tflDenominRotina").Value, -1)
            rsgf.MoveNext()
        Loop
Fecha:
        ' The recordset is Nothing if the error happened before Execute returned, so Close is only
        ' called on an opened recordset.
        If rsgf Is Nothing Then
        Else
            rsgf.Close()
        End If
        rsgf = Nothing
        Exit Sub

Trata_Erro:

        ' After reporting, Resume Fecha goes on to the cleanup instead of leaving the recordset
        ' open. Retorno is not changed on this path.
        oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: BuscaFolha")
        Resume Fecha


    End Sub
    ''' <summary>
    ''' Same as CarregaFolhas, but lists only run types with tflIdFolha4 equal to 1.
    ''' </summary>
    Public Sub CarregaFolhas2(ByVal pEmp As String, ByVal pCbFol As VB6ComboBox)
        Dim ssql As String
        Dim rsgf As ADODB.Recordset

        ssql = ""


        On Error GoTo Trata_Erro

        ssql = "SELECT tflCodFolha,tflDenominRotina "

        ssql = ssql & " FROM TIPOFOLHA"
        ssql = ssql & " WHERE tflCodEmpresa=" & "'" & fSqlTexto(pEmp) & "'"
        ' This extra filter is the only difference from CarregaFolhas. Run types whose tflIdFolha4
        ' is NULL or any value other than 1 are left out.
        ssql = ssql & " AND tflIdFolha4=1"
        ssql = ssql & " ORDER BY tflCodFolha ASC"

        rsgf = mvarCn.Execute(ssql, , 0)
        If rsgf.EOF = True Then GoTo Fecha
        Do Until rsgf.EOF
            pCbFol.AddItem(rsgf.Fields("tflCodFolha").Value & " - " & rsgf.Fields("tflDenominRotina").Value, -1)
            rsgf.MoveNext()
        Loop
Fecha:
        If rsgf Is Nothing Then
        Else
            rsgf.Close()
        End If
        rsgf = Nothing
        Exit Sub

Trata_Erro:

        ' Like CarregaFolhas, errors are reported and then cleanup runs. The combo keeps whatever
        ' entries were added before the failure.
        oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: BuscaFolha")
        Resume Fecha


    End Sub
    ''' <summary>
    ''' Inserts (pModo 1) or updates (any other value) the run identified by CodEmpresa,
    ''' DataCompetencia, CodFolha, DtInicVigencia, CaracFolha and ValidFolha. Retorno: 0 done, 15
    ''' the run already exists on insert, 45 the run does not exist on update, 2 error.
    ''' </summary>
    Public Sub Salva(ByVal pModo As Short)
        Dim ssql As String
        Dim op As Short
        Dim sAuxResv As String
        Dim rsIns As ADODB.Recordset

        ' op selects the statement built below: 1 for INSERT and 0 for UPDATE.
        op = 0
        ssql = ""
        sAuxResv = ""

        On Error GoTo Trata_Erro

        ' The existence check matches the same six key columns that the UPDATE's WHERE clause and
        ' Exclui use. Finding or not finding a row decides the path.
        ssql = "SELECT * "
        ssql = ssql & " FROM PARAMCALC "
        ssql = ssql & " WHERE pclCodEmpresa =" & "'" & fSqlTexto(mpclCodEmpresa) & "'"
        ssql = ssql & " AND pclDataCompetencia=" & mpclDataCompetencia
        ssql = ssql & " AND pclCodFolha=" & "'" & fSqlTexto(mpclCodFolha) & "'"
        ssql = ssql & " AND pclDtInicVigencia=" & oLib.CR_FormatData(mpclDtInicVigencia, mvarTipoBanco)
        ssql = ssql & " AND pclCaracFolha=" & mpclCaracFolha
        ssql = ssql & " AND pclValidFolha=" & mpclValidFolha


        rsIns = mvarCn.Execute(ssql, , 0)
        ' The decision works as a table. pModo 1 with no row inserts; pModo 1 with a row returns
        ' 15; any other pModo with no row returns 45; any other pModo with a row updates. For
        ' example, pModo 2 on a key that is not in the table gives Retorno 45 and writes nothing.
        If rsIns.EOF Then
            If pModo = 1 Then
                op = 1
            Else
                mvarRetorno = 45
                Exit Sub
            End If

        Else
            If pModo = 1 Then
                mvarRetorno = 15 'ja existe Msg 13
                Exit Sub
            Else
                op = 0
            End If
        End If

        If op = 1 Then
            ' The VALUES list below follows this column list one for one. A column added here
            ' needs its value at the same position in VALUES, or later values land in the wrong
            ' columns.
            ssql = "INSERT INTO PARAMCALC"
            ssql = ssql & "(pclCodEmpresa,pclCodFolha,pclDataCompetencia,pclDtInicVigencia,"
            ssql = ssql & "pclCaracFolha,pclValidFolha,pclDtFimVigencia,pclDataPagto,"
            ssql = ssql & "pclDataCompetComplem,pclReserva,pclESTpAcordo, pclESDtAcordo,"
            ssql = ssql & "pclESDtEfAcConv,"
            ssql = ssql & "pclESDscAcConv,"
            ssql = ssql & "pclESDtLei,"
            ssql = ssql & "pclESNrLei,"
            ssql = ssql & "pclESDtEfLei,"
            ssql = ssql & "pclESCodFolhaCons,"
            ssql = ssql & "pclESDataCompetenciaCons,"
            ssql = ssql & "pclESInicVigenciaCons,"
            ssql = ssql & "pclESCaracFolhaCons,"
            ssql = ssql & "pclESValidFolhaCons,"
            ssql = ssql & "pclEScompAcConv,"
            ssql = ssql & "pclESremunSuc,"
            ssql = ssql & "pclESSindAcordo,"
            ssql = ssql & "pclESCodFolhaCons1,"
            ssql = ssql & "pclESDataCompetenciaCons1,"
            ssql = ssql & "pclESInicVigenciaCons1,"
            ssql = ssql & "pclESCaracFolhaCons1,"
            ssql = ssql & "pclESValidFolhaCons1,"
            ssql = ssql & "pclESTpAcordo1,"
            ssql = ssql & "pclESDtAcordo1,"
            ssql = ssql & "pclESDtEfAcConv1,"
            ssql = ssql & "pclESDscAcConv1,"
            ssql = ssql & "pclESDtLei1,"
            ssql = ssql & "pclESNrLei1,"
            ssql = ssql & "pclESDtEfLei1,"
            ssql = ssql & "pclEScompAcConv1,"
            ssql = ssql & "pclESremunSuc1,"
            ssql = ssql & "pclESSindAcordo1,"
            ssql = ssql & "pclESCodFolhaCons2,"
            ssql = ssql & "pclESDataCompetenciaCons2,"
            ssql = ssql & "pclESInicVigenciaCons2,"
            ssql = ssql & "pclESCaracFolhaCons2,"
            ssql = ssql & "pclESValidFolhaCons2,"
            ssql = ssql & "pclESTpAcordo2,"
            ssql = ssql & "pclESDtAcordo2,"
            ssql = ssql & "pclESDtEfAcConv2,"
            ssql = ssql & "pclESDscAcConv2,"
            ssql = ssql & "pclESDtLei2,"
            ssql = ssql & "pclESNrLei2,"
            ssql = ssql & "pclESDtEfLei2,"
            ssql = ssql & "pclEScompAcConv2,"
            ssql = ssql & "pclESremunSuc2,"
            ssql = ssql & "pclESSindAcordo2)"
            ssql = ssql & " VALUES ("
            ' Text values go through fSqlTexto before being placed between quotes, so a company
            ' code such as a'b becomes 'a''b' in the statement.
            ssql = ssql & "'" & fSqlTexto(mpclCodEmpresa) & "',"
            ssql = ssql & "'" & fSqlTexto(mpclCodFolha) & "',"
            ssql = ssql & mpclDataCompetencia & ","
            ' The start date is a key column and has no NULL branch. It is formatted by
            ' CR_FormatDataEdit, while the WHERE clauses format it with CR_FormatData.
            ssql = ssql & oLib.CR_FormatDataEdit(mpclDtInicVigencia, mvarTipoBanco, "") & ","
            ssql = ssql & mpclCaracFolha & ","
            ssql = ssql & mpclValidFolha & ","
            ' A date that is blank after Trim is stored as NULL. sMoveDados turns NULL dates back
            ' into "", so an unset date stays NULL across a read and save.
            If Trim(mpclDtFimVigencia) = "" Then
                ssql = ssql & "NULL,"
            Else
                ssql = ssql & oLib.CR_FormatDataEdit(mpclDtFimVigencia, mvarTipoBanco, "") & ","
            End If
            If Trim(mpclDataPagto) = "" Then
                ssql = ssql & "NULL,"
            Else
                ssql = ssql & oLib.CR_FormatDataEdit(mpclDataPagto, mvarTipoBanco, "") & ","
            End If
            If Trim(mpclDataCompetComplem) = "" Then
                ssql = ssql & "NULL,"
            Else
                ssql = ssql & oLib.CR_FormatDataEdit(mpclDataCompetComplem, mvarTipoBanco, "") & ","
            End If
            ' Reserva must hold only the free text on entry. This overwrites it with the packed
            ' value, and it stays packed until the row is read again.
            sAuxResv = mpclReserva
            If mpclRsvFechada = True Then
                mpclReserva = "1"
            Else
                mpclReserva = "0"
            End If
            ' This packs pclReserva in the layout sMoveDados unpacks: the flag, then
            ' CodFolhaAprop, then the free text. Reading splits by fixed position, so
            ' CodFolhaAprop must be exactly four characters, or the text after it shifts on the
            ' next read. Example: closed, "0007" and "abc" give "10007abc".
            mpclReserva &= mpclRsvCdFolApr & sAuxResv
            ' fSqlTexto is applied to the packed string, so quotes in the free text are doubled
            ' only in the SQL, not in the stored value.
            ssql = ssql & "'" & fSqlTexto(mpclReserva) & "',"

            ' Numeric settings are concatenated without quotes. A Short property at its default
            ' therefore writes 0.
            ssql = ssql & mpclESTpAcordo & ","
            If Trim(mpclESDtAcordo) = "" Then
                ssql = ssql & "NULL,"
            Else
                ssql = ssql & oLib.CR_FormatDataEdit(mpclESDtAcordo, mvarTipoBanco, "") & ","
            End If


            If Trim(mpclESDtEfAcConv) = "" Then
                ssql = ssql & "NULL,"
            Else
                ssql = ssql & oLib.CR_FormatDataEdit(mpclESDtEfAcConv, mvarTipoBanco, "") & ","
            End If
            ' Text columns are always quoted. Blank text is stored as an empty string, while blank
            ' dates become NULL.
            ssql = ssql & "'" & fSqlTexto(mpclESDscAcConv) & "',"

            If Trim(mpclESDtLei) = "" Then
                ssql = ssql & "NULL,"
            Else
                ssql = ssql & oLib.CR_FormatDataEdit(mpclESDtLei, mvarTipoBanco, "") & ","
            End If
            ssql = ssql & "'" & fSqlTexto(mpclESNrLei) & "',"

            If Trim(mpclESDtEfLei) = "" Then
                ssql = ssql & "NULL,"
            Else
                ssql = ssql & oLib.CR_FormatDataEdit(mpclESDtEfLei, mvarTipoBanco, "") & ","
            End If


            ssql = ssql & "'" & fSqlTexto(mpclESCodFolhaCons) & "',"

            ' Competence values are written as plain integers, so 0 is stored when the reference
            ' competence was never set.
            ssql = ssql & mpclESDataCompetenciaCons & ","

            If Trim(mpclESInicVigenciaCons) = "" Then
                ssql = ssql & "NULL,"
            Else
                ssql = ssql & oLib.CR_FormatDataEdit(mpclESInicVigenciaCons, mvarTipoBanco, "") & ","
            End If
            ssql = ssql & mpclESCaracFolhaCons & ","
            ssql = ssql & mpclESValidFolhaCons & ","
            ssql = ssql & "'" & fSqlTexto(mpclEScompAcConv) & "',"
            ssql = ssql & mpclESremunSuc & ","
            ssql = ssql & "'" & fSqlTexto(mpclESSindAcordo) & "',"
            'campos 1 acordos convencoes coletivas
            ssql = ssql & "'" & fSqlTexto(mpclESCodFolhaCons1) & "',"
            ' Block 1 values follow the column order of the list above, starting with the
            ' reference run code and competence.
            ssql = ssql & mpclESDataCompetenciaCons1 & ","

            If Trim(mpclESInicVigenciaCons1) = "" Then
                ssql = ssql & "NULL,"
            Else
                ssql = ssql & oLib.CR_FormatDataEdit(mpclESInicVigenciaCons1, mvarTipoBanco, "") & ","
            End If
            ssql = ssql & mpclESCaracFolhaCons1 & ","
            ssql = ssql & mpclESValidFolhaCons1 & ","

            ssql = ssql & mpclESTpAcordo1 & ","
            If Trim(mpclESDtAcordo1) = "" Then
                ssql = ssql & "NULL,"
            Else
                ssql = ssql & oLib.CR_FormatDataEdit(mpclESDtAcordo1, mvarTipoBanco, "") & ","
            End If


            If Trim(mpclESDtEfAcConv1) = "" Then
                ssql = ssql & "NULL,"
            Else
                ssql = ssql & oLib.CR_FormatDataEdit(mpclESDtEfAcConv1, mvarTipoBanco, "") & ","
            End If
            ssql = ssql & "'" & fSqlTexto(mpclESDscAcConv1) & "',"

            If Trim(mpclESDtLei1) = "" Then
                ssql = ssql & "NULL,"
            Else
                ssql = ssql & oLib.CR_FormatDataEdit(mpclESDtLei1, mvarTipoBanco, "") & ","
            End If
            ssql = ssql & "'" & fSqlTexto(mpclESNrLei1) & "',"

            If Trim(mpclESDtEfLei1) = "" Then
                ssql = ssql & "NULL,"
            Else
                ssql = ssql & oLib.CR_FormatDataEdit(mpclESDtEfLei1, mvarTipoBanco, "") & ","
            End If

            ssql = ssql & "'" & fSqlTexto(mpclEScompAcConv1) & "',"
            ssql = ssql & mpclESremunSuc1 & ","
            ssql = ssql & "'" & fSqlTexto(mpclESSindAcordo1) & "',"
            ' campos campos acordo/convencao coletiva 2
            ssql = ssql & "'" & fSqlTexto(mpclESCodFolhaCons2) & "',"
            ' Block 2 values repeat block 1's order with the 2 suffix. pclESSindAcordo2 is the
            ' closing value and ends the list with ")".
            ssql = ssql & mpclESDataCompetenciaCons2 & ","

            If Trim(mpclESInicVigenciaCons2) = "" Then
                ssql = ssql & "NULL,"
            Else
                ssql = ssql & oLib.CR_FormatDataEdit(mpclESInicVigenciaCons2, mvarTipoBanco, "") & ","
            End If
            ssql = ssql & mpclESCaracFolhaCons2 & ","
            ssql = ssql & mpclESValidFolhaCons2 & ","

            ssql = ssql & mpclESTpAcordo2 & ","
            If Trim(mpclESDtAcordo2) = "" Then
                ssql = ssql & "NULL,"
            Else
                ssql = ssql & oLib.CR_FormatDataEdit(mpclESDtAcordo2, mvarTipoBanco, "") & ","
            End If


            If Trim(mpclESDtEfAcConv2) = "" Then
                ssql = ssql & "NULL,"
            Else
                ssql = ssql & oLib.CR_FormatDataEdit(mpclESDtEfAcConv2, mvarTipoBanco, "") & ","
            End If
            ssql = ssql & "'" & fSqlTexto(mpclESDscAcConv2) & "',"

            If Trim(mpclESDtLei2) = "" Then
                ssql = ssql & "NULL,"
            Else
                ssql = ssql & oLib.CR_FormatDataEdit(mpclESDtLei2, mvarTipoBanco, "") & ","
            End If
            ssql = ssql & "'" & fSqlTexto(mpclESNrLei2) & "',"

            If Trim(mpclESDtEfLei2) = "" Then
                ssql = ssql & "NULL,"
            Else
                ssql = ssql & oLib.CR_FormatDataEdit(mpclESDtEfLei2, mvarTipoBanco, "") & ","
            End If

            ssql = ssql & "'" & fSqlTexto(mpclEScompAcConv2) & "',"
            ssql = ssql & mpclESremunSuc2 & ","
            ssql = ssql & "'" & fSqlTexto(mpclESSindAcordo2) & "')"
        Else    ' ALTERACAO
            ' In the UPDATE, the first clause carries the SET keyword, and every clause ends with
            ' a comma that the next one relies on. pclReserva is appended last without a comma, so
            ' it must remain the final clause in both branches.
            ssql = "UPDATE PARAMCALC"
            ' When CodEmpresa equals the value given in CodEmpresaLocal, all settings are
            ' rewritten; otherwise only pclReserva is updated. The WHERE clause always uses
            ' CodEmpresa, so the key columns are never changed here.
            If mpclCodEmpresa = mpclCodEmpresaLocal Then
                ' Each date gets either "= NULL" or a formatted value, following the same blank
                ' rule as the insert, so a cleared field on screen clears the column.
                If Trim(mpclDtFimVigencia) = "" Then
                    ssql = ssql & " SET pclDtFimVigencia = NULL,"
                Else
                    ssql = ssql & " SET pclDtFimVigencia =" & oLib.CR_FormatDataEdit(mpclDtFimVigencia, mvarTipoBanco, "") & ","
                End If
                If Trim(mpclDataPagto) = "" Then
                    ssql = ssql & " pclDataPagto = NULL,"
                Else
                    ssql = ssql & " pclDataPagto=" & oLib.CR_FormatDataEdit(mpclDataPagto, mvarTipoBanco, "") & ","
                End If
                If Trim(mpclDataCompetComplem) = "" Then
                    ssql = ssql & " pclDataCompetComplem = NULL,"
                Else
                    ssql = ssql & " pclDataCompetComplem =" & oLib.CR_FormatDataEdit(mpclDataCompetComplem, mvarTipoBanco, "") & ","
                End If
                ssql = ssql & " pclESTpAcordo = " & mpclESTpAcordo & ","

                If Trim(mpclESDtAcordo) = "" Then
                    ssql = ssql & " pclESDtAcordo = NULL,"
                Else
                    ssql = ssql & " pclESDtAcordo =" & oLib.CR_FormatDataEdit(mpclESDtAcordo, mvarTipoBanco, "") & ","
                End If
                If Trim(mpclESDtEfAcConv) = "" Then
                    ssql = ssql & " pclESDtEfAcConv = NULL,"
                Else
                    ssql = ssql & " pclESDtEfAcConv =" & oLib.CR_FormatDataEdit(mpclESDtEfAcConv, mvarTipoBanco, "") & ","
                End If

                ' The three description columns of the UPDATE go through CR_fCheckTexto from
                ' CR77Lib, while the insert passes the same values through fSqlTexto.
                ssql = ssql & "pclESDscAcConv ='" & CR77Lib.oLib.CR_fCheckTexto(mpclESDscAcConv) & "',"

                If Trim(mpclESDtLei) = "" Then
                    ssql = ssql & " pclESDtLei = NULL,"
                Else
                    ssql = ssql & " pclESDtLei =" & oLib.CR_FormatDataEdit(mpclESDtLei, mvarTipoBanco, "") & ","
                End If
                ssql = ssql & "pclESNrLei ='" & fSqlTexto(mpclESNrLei) & "',"

                If Trim(mpclESDtEfLei) = "" Then
                    ssql = ssql & " pclESDtEfLei = NULL,"
                Else
                    ssql = ssql & " pclESDtEfLei =" & oLib.CR_FormatDataEdit(mpclESDtEfLei, mvarTipoBanco, "") & ","
                End If

                ssql = ssql & "pclESCodFolhaCons ='" & fSqlTexto(mpclESCodFolhaCons) & "',"

                ' Numbers are written as "column =value" with no quotes. This matches how the
                ' insert writes the same columns.
                ssql = ssql & "pclESDataCompetenciaCons =" & mpclESDataCompetenciaCons & ","

                If Trim(mpclESInicVigenciaCons) = "" Then
                    ssql = ssql & " pclESInicVigenciaCons = NULL,"
                Else
                    ssql = ssql & " pclESInicVigenciaCons =" & oLib.CR_FormatDataEdit(mpclESInicVigenciaCons, mvarTipoBanco, "") & ","
                End If
                ssql = ssql & "pclESCaracFolhaCons =" & mpclESCaracFolhaCons & ","
                ssql = ssql & "pclESValidFolhaCons =" & mpclESValidFolhaCons & ","


                ssql = ssql & "pclEScompAcConv ='" & fSqlTexto(mpclEScompAcConv) & "',"
                ssql = ssql & "pclESremunSuc =" & mpclESremunSuc & ","
                ssql = ssql & "pclESSindAcordo ='" & fSqlTexto(mpclESSindAcordo) & "',"
                'campos 1 acordos/convencoes coletivas
                ssql = ssql & "pclESCodFolhaCons1 ='" & fSqlTexto(mpclESCodFolhaCons1) & "',"
                ' Block 1 is rewritten in full when the company codes match, including fields the
                ' caller did not change. Every property therefore needs to hold the row's current
                ' value, normally loaded by MontaSet.
                ssql = ssql & "pclESDataCompetenciaCons1 =" & mpclESDataCompetenciaCons1 & ","

                If Trim(mpclESInicVigenciaCons1) = "" Then
                    ssql = ssql & " pclESInicVigenciaCons1 = NULL,"
                Else
                    ssql = ssql & " pclESInicVigenciaCons1 =" & oLib.CR_FormatDataEdit(mpclESInicVigenciaCons1, mvarTipoBanco, "") & ","
                End If
                ssql = ssql & "pclESCaracFolhaCons1 =" & mpclESCaracFolhaCons1 & ","
                ssql = ssql & "pclESValidFolhaCons1 =" & mpclESValidFolhaCons1 & ","

                ssql = ssql & " pclESTpAcordo1 = " & mpclESTpAcordo1 & ","

                If Trim(mpclESDtAcordo1) = "" Then
                    ssql = ssql & " pclESDtAcordo1 = NULL,"
                Else
                    ssql = ssql & " pclESDtAcordo1 =" & oLib.CR_FormatDataEdit(mpclESDtAcordo1, mvarTipoBanco, "") & ","
                End If
                If Trim(mpclESDtEfAcConv1) = "" Then
                    ssql = ssql & " pclESDtEfAcConv1 = NULL,"
                Else
                    ssql = ssql & " pclESDtEfAcConv1 =" & oLib.CR_FormatDataEdit(mpclESDtEfAcConv1, mvarTipoBanco, "") & ","
                End If

                ssql = ssql & "pclESDscAcConv1 ='" & CR77Lib.oLib.CR_fCheckTexto(mpclESDscAcConv1) & "',"

                If Trim(mpclESDtLei1) = "" Then
                    ssql = ssql & " pclESDtLei1 = NULL,"
                Else
                    ssql = ssql & " pclESDtLei1 =" & oLib.CR_FormatDataEdit(mpclESDtLei1, mvarTipoBanco, "") & ","
                End If
                ssql = ssql & "pclESNrLei1 ='" & fSqlTexto(mpclESNrLei1) & "',"

                If Trim(mpclESDtEfLei1) = "" Then
                    ssql = ssql & " pclESDtEfLei1 = NULL,"
                Else
                    ssql = ssql & " pclESDtEfLei1 =" & oLib.CR_FormatDataEdit(mpclESDtEfLei1, mvarTipoBanco, "") & ","
                End If

                ssql = ssql & "pclEScompAcConv1 ='" & fSqlTexto(mpclEScompAcConv1) & "',"
                ssql = ssql & "pclESremunSuc1 =" & mpclESremunSuc1 & ","
                ssql = ssql & "pclESSindAcordo1 ='" & fSqlTexto(mpclESSindAcordo1) & "',"
                ' campos acordo/convencoes coletivas 2
                ssql = ssql & "pclESCodFolhaCons2 ='" & fSqlTexto(mpclESCodFolhaCons2) & "',"
                ' Block 2 is rewritten in the same way, and its last text clause ends with the
                ' comma that pclReserva follows.
                ssql = ssql & "pclESDataCompetenciaCons2 =" & mpclESDataCompetenciaCons2 & ","

                If Trim(mpclESInicVigenciaCons2) = "" Then
                    ssql = ssql & " pclESInicVigenciaCons2 = NULL,"
                Else
                    ssql = ssql & " pclESInicVigenciaCons2 =" & oLib.CR_FormatDataEdit(mpclESInicVigenciaCons2, mvarTipoBanco, "") & ","
                End If
                ssql = ssql & "pclESCaracFolhaCons2 =" & mpclESCaracFolhaCons2 & ","
                ssql = ssql & "pclESValidFolhaCons2 =" & mpclESValidFolhaCons2 & ","

                ssql = ssql & " pclESTpAcordo2 = " & mpclESTpAcordo2 & ","

                If Trim(mpclESDtAcordo2) = "" Then
                    ssql = ssql & " pclESDtAcordo2 = NULL,"
                Else
                    ssql = ssql & " pclESDtAcordo2 =" & oLib.CR_FormatDataEdit(mpclESDtAcordo2, mvarTipoBanco, "") & ","
                End If
                If Trim(mpclESDtEfAcConv2) = "" Then
                    ssql = ssql & " pclESDtEfAcConv2 = NULL,"
                Else
                    ssql = ssql & " pclESDtEfAcConv2 =" & oLib.CR_FormatDataEdit(mpclESDtEfAcConv2, mvarTipoBanco, "") & ","
                End If

                ssql = ssql & "pclESDscAcConv2 ='" & CR77Lib.oLib.CR_fCheckTexto(mpclESDscAcConv2) & "',"

                If Trim(mpclESDtLei2) = "" Then
                    ssql = ssql & " pclESDtLei2 = NULL,"
                Else
                    ssql = ssql & " pclESDtLei2 =" & oLib.CR_FormatDataEdit(mpclESDtLei2, mvarTipoBanco, "") & ","
                End If
                ssql = ssql & "pclESNrLei2 ='" & fSqlTexto(mpclESNrLei2) & "',"

                If Trim(mpclESDtEfLei2) = "" Then
                    ssql = ssql & " pclESDtEfLei2 = NULL,"
                Else
                    ssql = ssql & " pclESDtEfLei2 =" & oLib.CR_FormatDataEdit(mpclESDtEfLei2, mvarTipoBanco, "") & ","
                End If

                ssql = ssql & "pclEScompAcConv2 ='" & fSqlTexto(mpclEScompAcConv2) & "',"
                ssql = ssql & "pclESremunSuc2 =" & mpclESremunSuc2 & ","
                ssql = ssql & "pclESSindAcordo2 ='" & fSqlTexto(mpclESSindAcordo2) & "',"
            Else
                ' When the company codes differ, only " SET " is added. The statement becomes
                ' UPDATE PARAMCALC SET  pclReserva ='...' WHERE ..., which changes nothing but the
                ' packed flag, CodFolhaAprop and free text.
                ssql = ssql & " SET "
            End If
            ' Same packing as the insert branch. Reserva is left holding the packed value.
            sAuxResv = mpclReserva
            If mpclRsvFechada = True Then
                mpclReserva = "1"
            Else
                mpclReserva = "0"
            End If
            mpclReserva &= mpclRsvCdFolApr & sAuxResv
            ' The packed value is quoted after fSqlTexto, as in the insert branch.
            ssql = ssql & " pclReserva ='" & fSqlTexto(mpclReserva) & "'"

            ' This WHERE clause repeats the existence-check key, so the UPDATE touches the row
            ' that was found above and leaves the key columns as they are.
            ssql = ssql & " WHERE pclCodEmpresa =" & "'" & fSqlTexto(mpclCodEmpresa) & "'"
            ssql = ssql & " AND pclDataCompetencia=" & mpclDataCompetencia
            ssql = ssql & " AND pclCodFolha=" & "'" & fSqlTexto(mpclCodFolha) & "'"
            ssql = ssql & " AND pclDtInicVigencia=" & oLib.CR_FormatData(mpclDtInicVigencia, mvarTipoBanco)
            ssql = ssql & " AND pclCaracFolha=" & mpclCaracFolha
            ssql = ssql & " AND pclValidFolha=" & mpclValidFolha

        End If

        ' Runs the single INSERT or UPDATE built above. Retorno becomes 0 only if it raised no
        ' error.
        mvarCn.Execute(ssql)

        mvarRetorno = 0

Fecha:
        ' The existence-check recordset is closed on success and, through Resume Fecha, after an
        ' error. The two early Exit Sub paths for 15 and 45 return before this point.
        If rsIns Is Nothing Then
        Else
            rsIns.Close()
        End If
        rsIns = Nothing

        Exit Sub

Trata_Erro:

        ' The failing statement's error is reported under the name Salva, and Retorno 2 replaces
        ' any earlier value.
        oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: Salva")
        mvarRetorno = 2
        Resume Fecha
        Resume


    End Sub

    ''' <summary>
    ''' Copies the current row into the fields. NULL text and date columns become "" and NULL
    ''' numeric columns become 0. Retorno is 1 when there is no row.
    ''' </summary>
    Private Sub sMoveDados()


        On Error GoTo Trata_Erro

        ' Both guards return 1 without touching the fields, so the properties keep the values of
        ' the last row loaded.
        If mvarDset Is Nothing Then
            mvarRetorno = 1
            Exit Sub
        End If

        If mvarDset.EOF Then
            mvarRetorno = 1
            Exit Sub
        End If

        ' Each column follows the same pattern: NULL becomes "" or 0, and anything else is
        ' assigned to the typed field. The whole property set therefore always reflects one row.
        If IsDBNull(mvarDset.Fields("pclCodEmpresa").Value) Then
            mpclCodEmpresa = ""
        Else
            mpclCodEmpresa = mvarDset.Fields("pclCodEmpresa").Value
        End If

        If IsDBNull(mvarDset.Fields("pclCodFolha").Value) Then
            mpclCodFolha = ""
        Else
            mpclCodFolha = mvarDset.Fields("pclCodFolha").Value
        End If

        If IsDBNull(mvarDset.Fields("pclDataCompetencia").Value) Then
            mpclDataCompetencia = 0
        Else
            ' The database value is converted to Integer on assignment, so a competence such as
            ' 202403 is held as a number for the period arithmetic in MontaSet.
            mpclDataCompetencia = mvarDset.Fields("pclDataCompetencia").Value
        End If

        If IsDBNull(mvarDset.Fields("pclDtInicVigencia").Value) Then
            mpclDtInicVigencia = ""
        Else
            ' The key date is kept as the database value in an Object field. Salva and Exclui
            ' format it again with TipoBanco when it goes back into SQL.
            mpclDtInicVigencia = mvarDset.Fields("pclDtInicVigencia").Value
        End If

        If IsDBNull(mvarDset.Fields("pclDtFimVigencia").Value) Then
            mpclDtFimVigencia = ""
        Else
            mpclDtFimVigencia = mvarDset.Fields("pclDtFimVigencia").Value
        End If

        If IsDBNull(mvarDset.Fields("pclCaracFolha").Value) Then
            mpclCaracFolha = 0
        Else
            mpclCaracFolha = mvarDset.Fields("pclCaracFolha").Value
        End If

        If IsDBNull(mvarDset.Fields("pclValidFolha").Value) Then
            mpclValidFolha = 0
        Else
            mpclValidFolha = mvarDset.Fields("pclValidFolha").Value
        End If

        If IsDBNull(mvarDset.Fields("pclDataPagto").Value) Then
            mpclDataPagto = ""
        Else
            mpclDataPagto = mvarDset.Fields("pclDataPagto").Value
        End If

        If IsDBNull(mvarDset.Fields("pclDataCompetComplem").Value) Then
            mpclDataCompetComplem = ""
        Else
            mpclDataCompetComplem = mvarDset.Fields("pclDataCompetComplem").Value
        End If

        ' DenomRotina and TipoFolha come only from the TIPOFOLHA join in MontaSet, so this routine
        ' needs a recordset with those columns.
        If IsDBNull(mvarDset.Fields("tflDenominRotina").Value) Then
            ' Read from the joined TIPOFOLHA columns, which only MontaSet's query supplies.
            mvarDenomRotina = ""
        Else
            mvarDenomRotina = mvarDset.Fields("tflDenominRotina").Value
        End If

        If IsDBNull(mvarDset.Fields("tflTipoFolha").Value) Then
            mvarTipoFolha = 0
        Else
            mvarTipoFolha = mvarDset.Fields("tflTipoFolha").Value
        End If

        ' Prefixing "" turns a NULL pclReserva into an empty string, which reads as open with no
        ' CodFolhaAprop and no text.
        mpclReserva = "" & mvarDset.Fields("pclReserva").Value
        ' An empty or NULL pclReserva is treated as an open run with no CodFolhaAprop. Reserva
        ' stays "".
        If mpclReserva = "" Then
            mpclRsvFechada = False
            mpclRsvCdFolApr = ""
        Else
            ' Only the exact character "1" means closed. Any other first character, including "0",
            ' leaves FolhaFechada False.
            If Left(mpclReserva, 1) = "1" Then
                mpclRsvFechada = True
            Else
                mpclRsvFechada = False
            End If
            ' The stored pclReserva packs three values by position. Character 1 is the closed flag
            ' ("1" means closed), characters 2 to 5 are CodFolhaAprop, and everything from
            ' character 6 on is the free text kept in Reserva. Example: "10007abc" gives
            ' FolhaFechada True, CodFolhaAprop "0007" and Reserva "abc".
            mpclRsvCdFolApr = Mid(mpclReserva, 2, 4)
            mpclReserva = Mid(mpclReserva, 6)
        End If

        ' From here the agreement and law columns follow the same NULL rule: dates and text become
        ' "", and numbers become 0.
        If IsDBNull(mvarDset.Fields("pclESTpAcordo").Value) Then
            mpclESTpAcordo = 0
        Else
            mpclESTpAcordo = mvarDset.Fields("pclESTpAcordo").Value
        End If

        If IsDBNull(mvarDset.Fields("pclESDtAcordo").Value) Then
            mpclESDtAcordo = ""
        Else
            mpclESDtAcordo = mvarDset.Fields("pclESDtAcordo").Value
        End If

        If IsDBNull(mvarDset.Fields("pclESDtEfAcConv").Value) Then
            mpclESDtEfAcConv = ""
        Else
            mpclESDtEfAcConv = mvarDset.Fields("pclESDtEfAcConv").Value
        End If

        If IsDBNull(mvarDset.Fields("pclESDscAcConv").Value) Then
            mpclESDscAcConv = ""
        Else
            mpclESDscAcConv = mvarDset.Fields("pclESDscAcConv").Value
        End If

        If IsDBNull(mvarDset.Fields("pclESDtLei").Value) Then
            mpclESDtLei = ""
        Else
            mpclESDtLei = mvarDset.Fields("pclESDtLei").Value
        End If

        If IsDBNull(mvarDset.Fields("pclESNrLei").Value) Then
            mpclESNrLei = ""
        Else
            mpclESNrLei = mvarDset.Fields("pclESNrLei").Value
        End If

        If IsDBNull(mvarDset.Fields("pclESDtEfLei").Value) Then
            mpclESDtEfLei = ""
        Else
            mpclESDtEfLei = mvarDset.Fields("pclESDtEfLei").Value
        End If

        If IsDBNull(mvarDset.Fields("pclESCodFolhaCons").Value) Then
            mpclESCodFolhaCons = ""
        Else
            mpclESCodFolhaCons = mvarDset.Fields("pclESCodFolhaCons").Value
        End If

        ' NULL competence becomes 0, and Salva writes that 0 back on the next save.
        If IsDBNull(mvarDset.Fields("pclESDataCompetenciaCons").Value) Then
            mpclESDataCompetenciaCons = 0
        Else
            mpclESDataCompetenciaCons = mvarDset.Fields("pclESDataCompetenciaCons").Value
        End If

        If IsDBNull(mvarDset.Fields("pclESInicVigenciaCons").Value) Then
            mpclESInicVigenciaCons = ""
        Else
            mpclESInicVigenciaCons = mvarDset.Fields("pclESInicVigenciaCons").Value
        End If

        If IsDBNull(mvarDset.Fields("pclESCaracFolhaCons").Value) Then
            mpclESCaracFolhaCons = 0
        Else
            mpclESCaracFolhaCons = mvarDset.Fields("pclESCaracFolhaCons").Value
        End If

        If IsDBNull(mvarDset.Fields("pclESValidFolhaCons").Value) Then
            mpclESValidFolhaCons = 0
        Else
            mpclESValidFolhaCons = mvarDset.Fields("pclESValidFolhaCons").Value
        End If

        If IsDBNull(mvarDset.Fields("pclEScompAcConv").Value) Then
            mpclEScompAcConv = ""
        Else
            mpclEScompAcConv = mvarDset.Fields("pclEScompAcConv").Value
        End If
        If IsDBNull(mvarDset.Fields("pclESremunSuc").Value) Then
            mpclESremunSuc = 0
        Else
            mpclESremunSuc = mvarDset.Fields("pclESremunSuc").Value
        End If
        'esp novo campo pois o sindac é digitado em Descrição
        If IsDBNull(mvarDset.Fields("pclESSindAcordo").Value) Then
            mpclESSindAcordo = ""
        Else
            mpclESSindAcordo = mvarDset.Fields("pclESSindAcordo").Value
        End If
        ' novos campos para acordo copenvao coletiva 1
        'campos novos 1  acordos convencoes coletivas
        If IsDBNull(mvarDset.Fields("pclESCodFolhaCons1").Value) Then
            mpclESCodFolhaCons1 = ""
        Else
            mpclESCodFolhaCons1 = mvarDset.Fields("pclESCodFolhaCons1").Value
        End If

        If IsDBNull(mvarDset.Fields("pclESDataCompetenciaCons1").Value) Then
            mpclESDataCompetenciaCons1 = 0
        Else
            mpclESDataCompetenciaCons1 = mvarDset.Fields("pclESDataCompetenciaCons1").Value
        End If

        If IsDBNull(mvarDset.Fields("pclESInicVigenciaCons1").Value) Then
            mpclESInicVigenciaCons1 = ""
        Else
            mpclESInicVigenciaCons1 = mvarDset.Fields("pclESInicVigenciaCons1").Value
        End If
        If IsDBNull(mvarDset.Fields("pclESCaracFolhaCons1").Value) Then
            mpclESCaracFolhaCons1 = 0
        Else
            mpclESCaracFolhaCons1 = mvarDset.Fields("pclESCaracFolhaCons1").Value
        End If

        If IsDBNull(mvarDset.Fields("pclESValidFolhaCons1").Value) Then
            mpclESValidFolhaCons1 = 0
        Else
            mpclESValidFolhaCons1 = mvarDset.Fields("pclESValidFolhaCons1").Value
        End If


        If IsDBNull(mvarDset.Fields("pclESTpAcordo1").Value) Then
            mpclESTpAcordo1 = 0
        Else
            mpclESTpAcordo1 = mvarDset.Fields("pclESTpAcordo1").Value
        End If

        If IsDBNull(mvarDset.Fields("pclESDtAcordo1").Value) Then
            mpclESDtAcordo1 = ""
        Else
            mpclESDtAcordo1 = mvarDset.Fields("pclESDtAcordo1").Value
        End If

        If IsDBNull(mvarDset.Fields("pclESDtEfAcConv1").Value) Then
            mpclESDtEfAcConv1 = ""
        Else
            mpclESDtEfAcConv1 = mvarDset.Fields("pclESDtEfAcConv1").Value
        End If

        If IsDBNull(mvarDset.Fields("pclESDscAcConv1").Value) Then
            mpclESDscAcConv1 = ""
        Else
            mpclESDscAcConv1 = mvarDset.Fields("pclESDscAcConv1").Value
        End If

        If IsDBNull(mvarDset.Fields("pclESDtLei1").Value) Then
            mpclESDtLei1 = ""
        Else
            mpclESDtLei1 = mvarDset.Fields("pclESDtLei1").Value
        End If

        If IsDBNull(mvarDset.Fields("pclESNrLei1").Value) Then
            mpclESNrLei1 = ""
        Else
            mpclESNrLei1 = mvarDset.Fields("pclESNrLei1").Value
        End If

        If IsDBNull(mvarDset.Fields("pclESDtEfLei1").Value) Then
            mpclESDtEfLei1 = ""
        Else
            mpclESDtEfLei1 = mvarDset.Fields("pclESDtEfLei1").Value
        End If
        If IsDBNull(mvarDset.Fields("pclEScompAcConv1").Value) Then
            mpclEScompAcConv1 = ""
        Else
            mpclEScompAcConv1 = mvarDset.Fields("pclEScompAcConv1").Value
        End If
        If IsDBNull(mvarDset.Fields("pclESremunSuc1").Value) Then
            mpclESremunSuc1 = 0
        Else
            mpclESremunSuc1 = mvarDset.Fields("pclESremunSuc1").Value
        End If
        If IsDBNull(mvarDset.Fields("pclESSindAcordo1").Value) Then
            mpclESSindAcordo1 = ""
        Else
            mpclESSindAcordo1 = mvarDset.Fields("pclESSindAcordo1").Value
        End If
        ' novos campos para acordo copenvao coletiva 2
        If IsDBNull(mvarDset.Fields("pclESCodFolhaCons2").Value) Then
            mpclESCodFolhaCons2 = ""
        Else
            mpclESCodFolhaCons2 = mvarDset.Fields("pclESCodFolhaCons2").Value
        End If

        If IsDBNull(mvarDset.Fields("pclESDataCompetenciaCons2").Value) Then
            mpclESDataCompetenciaCons2 = 0
        Else
            mpclESDataCompetenciaCons2 = mvarDset.Fields("pclESDataCompetenciaCons2").Value
        End If

        If IsDBNull(mvarDset.Fields("pclESInicVigenciaCons2").Value) Then
            mpclESInicVigenciaCons2 = ""
        Else
            mpclESInicVigenciaCons2 = mvarDset.Fields("pclESInicVigenciaCons2").Value
        End If
        If IsDBNull(mvarDset.Fields("pclESCaracFolhaCons2").Value) Then
            mpclESCaracFolhaCons2 = 0
        Else
            mpclESCaracFolhaCons2 = mvarDset.Fields("pclESCaracFolhaCons2").Value
        End If

        If IsDBNull(mvarDset.Fields("pclESValidFolhaCons2").Value) Then
            mpclESValidFolhaCons2 = 0
        Else
            mpclESValidFolhaCons2 = mvarDset.Fields("pclESValidFolhaCons2").Value
        End If


        If IsDBNull(mvarDset.Fields("pclESTpAcordo2").Value) Then
            mpclESTpAcordo2 = 0
        Else
            mpclESTpAcordo2 = mvarDset.Fields("pclESTpAcordo2").Value
        End If

        If IsDBNull(mvarDset.Fields("pclESDtAcordo2").Value) Then
            mpclESDtAcordo2 = ""
        Else
            mpclESDtAcordo2 = mvarDset.Fields("pclESDtAcordo2").Value
        End If

        If IsDBNull(mvarDset.Fields("pclESDtEfAcConv2").Value) Then
            mpclESDtEfAcConv2 = ""
        Else
            mpclESDtEfAcConv2 = mvarDset.Fields("pclESDtEfAcConv2").Value
        End If

        If IsDBNull(mvarDset.Fields("pclESDscAcConv2").Value) Then
            mpclESDscAcConv2 = ""
        Else
            mpclESDscAcConv2 = mvarDset.Fields("pclESDscAcConv2").Value
        End If

        If IsDBNull(mvarDset.Fields("pclESDtLei2").Value) Then
            mpclESDtLei2 = ""
        Else
            mpclESDtLei2 = mvarDset.Fields("pclESDtLei2").Value
        End If

        If IsDBNull(mvarDset.Fields("pclESNrLei2").Value) Then
            mpclESNrLei2 = ""
        Else
            mpclESNrLei2 = mvarDset.Fields("pclESNrLei2").Value
        End If

        If IsDBNull(mvarDset.Fields("pclESDtEfLei2").Value) Then
            mpclESDtEfLei2 = ""
        Else
            mpclESDtEfLei2 = mvarDset.Fields("pclESDtEfLei2").Value
        End If
        If IsDBNull(mvarDset.Fields("pclEScompAcConv2").Value) Then
            mpclEScompAcConv2 = ""
        Else
            mpclEScompAcConv2 = mvarDset.Fields("pclEScompAcConv2").Value
        End If
        If IsDBNull(mvarDset.Fields("pclESremunSuc2").Value) Then
            mpclESremunSuc2 = 0
        Else
            mpclESremunSuc2 = mvarDset.Fields("pclESremunSuc2").Value
        End If
        If IsDBNull(mvarDset.Fields("pclESSindAcordo2").Value) Then
            mpclESSindAcordo2 = ""
        Else
            mpclESSindAcordo2 = mvarDset.Fields("pclESSindAcordo2").Value
        End If

        ' Retorno 0 is set only after every column has been read. An error partway through leaves
        ' the earlier fields with the new row's values and the later ones with the old row's
        ' values, and Retorno is 2.
        mvarRetorno = 0

        Exit Sub

Trata_Erro:

        ' The error is reported under the name MoveDados. Retorno 2 then passes back through
        ' MontaSet or LeProximo to the caller.
        oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: MoveDados")
        mvarRetorno = 2
        Exit Sub


    End Sub

    ''' <summary>
    ''' Deletes the run's PARAMCALC row, its MEMORIA_CALCULO rows and, unless NaoPodeExclMovim is
    ''' True, its MOVIMENTO rows. Retorno is 0 on success and 2 on error.
    ''' </summary>
    Public Sub Exclui()
        ' The deletes use the key properties as they stand. They are normally loaded by MontaSet
        ' so that DtFimVigencia also matches the dependent rows.
        Dim ssql As String
        ssql = ""


        On Error GoTo Trata_Erro

        ' With TipoBanco 2 no transaction is opened, so each delete stands alone and a failure
        ' leaves the earlier deletes in place. For other types the deletes commit or roll back
        ' together.
        If mvarTipoBanco <> 2 Then mvarCn.BeginTrans()

        ' The PARAMCALC row is removed by the same six-column key that Salva uses.
        ssql = "DELETE "
        ssql = ssql & " FROM PARAMCALC"
        ssql = ssql & " WHERE pclCodEmpresa =" & "'" & fSqlTexto(mpclCodEmpresa) & "'"
        ssql = ssql & " AND pclDataCompetencia=" & mpclDataCompetencia
        ssql = ssql & " AND pclCodFolha=" & "'" & fSqlTexto(mpclCodFolha) & "'"
        ssql = ssql & " AND pclDtInicVigencia=" & oLib.CR_FormatData(mpclDtInicVigencia, mvarTipoBanco)
        ssql = ssql & " AND pclCaracFolha=" & mpclCaracFolha
        ssql = ssql & " AND pclValidFolha=" & mpclValidFolha

        ' Each Execute runs at once. Inside the transaction it still depends on the commit below
        ' to become permanent.
        mvarCn.Execute(ssql)


        ' Calculation memory is matched by run code, competence, both validity dates and
        ' CaracFolha. The filter has no company column, and DtFimVigencia must hold the same end
        ' date the memory rows carry.
        ssql = "DELETE FROM MEMORIA_CALCULO"
        ' Memory rows are matched on memTipoFolhaSecund against the run code. Rows of every
        ' company that share these values are removed.
        ssql = ssql & " WHERE memTipoFolhaSecund='" & fSqlTexto(mpclCodFolha) & "'"
        ssql = ssql & " AND memDataCompet=" & mpclDataCompetencia
        ssql = ssql & " AND memDtInicVigencia=" & oLib.CR_FormatData(mpclDtInicVigencia, mvarTipoBanco)
        ssql = ssql & " AND memDtFimVigencia=" & oLib.CR_FormatData(mpclDtFimVigencia, mvarTipoBanco)
        ssql = ssql & " AND memCaracFolha=" & mpclCaracFolha

        mvarCn.Execute(ssql)

        ' MOVIMENTO is kept when NaoPodeExclMovim is True. Otherwise entries are matched by
        ' company, run code, competence and both validity dates, without CaracFolha.
        If Me.mNaoPodeExclMovim = False Then ' so quando eh normal
            ' Exclui Movimento tambem
            ssql = "DELETE FROM MOVIMENTO"
            ' MOVIMENTO rows are matched by company, run code, competence and both validity dates.
            ' Runs that share these values but differ in CaracFolha or ValidFolha lose the same
            ' entries.
            ssql = ssql & " WHERE movCodEmpresa=" & "'" & fSqlTexto(mpclCodEmpresa) & "'"
            ssql = ssql & " AND movTipoFolhaSecund='" & fSqlTexto(mpclCodFolha) & "'"
            ssql = ssql & " AND movDataCompetencia=" & mpclDataCompetencia
            ' The start-date column here is named movDtInicVigencial. It is formatted with
            ' CR_FormatData like the other date filters.
            ssql = ssql & " AND movDtInicVigencial=" & oLib.CR_FormatData(mpclDtInicVigencia, mvarTipoBanco)
            ssql = ssql & " AND movDtFimVigencia=" & oLib.CR_FormatData(mpclDtFimVigencia, mvarTipoBanco)
            mvarCn.Execute(ssql)
        End If

        ' The commit makes all the deletes permanent together, and it is reached only if none of
        ' them raised an error.
        If mvarTipoBanco <> 2 Then mvarCn.CommitTrans()

        mvarRetorno = 0

        Exit Sub

Trata_Erro:

        ' The error is reported before rolling back, and Retorno 2 is set afterwards.
        oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: Exclui")

        ' Undoes whatever deletes ran before the error, except with TipoBanco 2, where no
        ' transaction was opened.
        If mvarTipoBanco <> 2 Then mvarCn.RollbackTrans()

        mvarRetorno = 2
        Exit Sub


    End Sub

    ''' <summary>
    ''' Moves the recordset from MontaSet forward and loads the next row into the properties.
    ''' Retorno is 1 when there is no recordset or the end is reached.
    ''' </summary>
    Public Sub LeProximo()

        ' With On Error Resume Next, errors in MoveNext or in the EOF test are not raised to the
        ' caller. Execution simply continues to the next statement.
        On Error Resume Next

        ' Without a prior MontaSet, or after FechaSet, there is nothing to advance, so Retorno is
        ' 1.
        If mvarDset Is Nothing Then
            mvarRetorno = 1
            Exit Sub
        End If

        ' MoveNext follows MontaSet's ORDER BY in period mode: run code ascending, then competence
        ' from newest to oldest.
        mvarDset.MoveNext()

        If mvarDset.EOF Then
            mvarRetorno = 1
            Exit Sub
        End If

        ' sMoveDados sets Retorno to 0 for a loaded row. A caller loops while Retorno is 0 after
        ' MontaSet and then after each LeProximo.
        Call sMoveDados()

    End Sub

    ''' <summary>
    ''' Empty routine called from New. All fields start from their declared defaults.
    ''' </summary>
    Private Sub Class_Initialize_VB6()

    End Sub

    ''' <summary>
    ''' Runs on Dispose and closes only the recordset. The connection given in BD is not closed
    ''' here.
    ''' </summary>
    Private Sub Class_Terminate_VB6()

        ' Errors while closing are ignored, so disposing an object whose recordset is already
        ' closed does not raise.
        On Error Resume Next

        If mvarDset Is Nothing Then
        Else
            mvarDset.Close()
        End If
        ' The recordset reference is dropped whether or not Close succeeded.
        mvarDset = Nothing

    End Sub
    ''' <summary>
    ''' Inserts a new run with the base settings and the unsuffixed agreement block only; the
    ''' columns of blocks 1 and 2 are not listed. Retorno is 45 when the run already exists (unlike
    ''' Salva, where 45 means it is missing), 0 on success and 2 on error.
    ''' </summary>
    Public Sub Salva2()
        Dim ssql As String
        Dim sAuxResv As String
        Dim rsIns As ADODB.Recordset

        ' Salva2 has no mode parameter. It only inserts, and it refuses an existing key.
        ssql = ""
        sAuxResv = ""

        On Error GoTo Trata_Erro

        ssql = "SELECT * "
        ssql = ssql & " FROM PARAMCALC "
        ssql = ssql & " WHERE pclCodEmpresa =" & "'" & fSqlTexto(mpclCodEmpresa) & "'"
        ssql = ssql & " AND pclDataCompetencia=" & mpclDataCompetencia
        ssql = ssql & " AND pclCodFolha=" & "'" & fSqlTexto(mpclCodFolha) & "'"
        ssql = ssql & " AND pclDtInicVigencia=" & oLib.CR_FormatData(mpclDtInicVigencia, mvarTipoBanco)
        ssql = ssql & " AND pclCaracFolha=" & mpclCaracFolha
        ssql = ssql & " AND pclValidFolha=" & mpclValidFolha


        ' The existence check uses the six-column key shared with Salva and Exclui.
        rsIns = mvarCn.Execute(ssql, , 0)
        ' A found row returns 45 at once, and nothing is written.
        If Not rsIns.EOF Then
            mvarRetorno = 45
            Exit Sub
        End If

        ' INCLUSAO

        ssql = "INSERT INTO PARAMCALC"
        ' The column list ends at pclESValidFolhaCons, so EScompAcConv, ESremunSuc, ESSindAcordo
        ' and both numbered blocks are not written. Those columns take whatever the table gives
        ' them by default.
        ssql = ssql & "(pclCodEmpresa,pclCodFolha,pclDataCompetencia,pclDtInicVigencia,"
        ssql = ssql & "pclCaracFolha,pclValidFolha,pclDtFimVigencia,pclDataPagto,"
        ssql = ssql & "pclDataCompetComplem,pclReserva,pclESTpAcordo, pclESDtAcordo,"
        ssql = ssql & "pclESDtEfAcConv,"
        ssql = ssql & "pclESDscAcConv,"
        ssql = ssql & "pclESDtLei,"
        ssql = ssql & "pclESNrLei,"
        ssql = ssql & "pclESDtEfLei,"
        ssql = ssql & "pclESCodFolhaCons,"
        ssql = ssql & "pclESDataCompetenciaCons,"
        ssql = ssql & "pclESInicVigenciaCons,"
        ssql = ssql & "pclESCaracFolhaCons,"
        ssql = ssql & "pclESValidFolhaCons)"
        ssql = ssql & " VALUES ("
        ssql = ssql & "'" & fSqlTexto(mpclCodEmpresa) & "',"
        ssql = ssql & "'" & fSqlTexto(mpclCodFolha) & "',"
        ssql = ssql & mpclDataCompetencia & ","
        ' The key date is formatted without a blank check, the same as in Salva's insert.
        ssql = ssql & oLib.CR_FormatDataEdit(mpclDtInicVigencia, mvarTipoBanco, "") & ","
        ssql = ssql & mpclCaracFolha & ","
        ssql = ssql & mpclValidFolha & ","
        If Trim(mpclDtFimVigencia) = "" Then
            ssql = ssql & "NULL,"
        Else
            ssql = ssql & oLib.CR_FormatDataEdit(mpclDtFimVigencia, mvarTipoBanco, "") & ","
        End If
        If Trim(mpclDataPagto) = "" Then
            ssql = ssql & "NULL,"
        Else
            ssql = ssql & oLib.CR_FormatDataEdit(mpclDataPagto, mvarTipoBanco, "") & ","
        End If
        If Trim(mpclDataCompetComplem) = "" Then
            ssql = ssql & "NULL,"
        Else
            ssql = ssql & oLib.CR_FormatDataEdit(mpclDataCompetComplem, mvarTipoBanco, "") & ","
        End If
        ' Same packing as Salva. Reserva is left holding the packed value.
        sAuxResv = mpclReserva
        If mpclRsvFechada = True Then
            mpclReserva = "1"
        Else
            mpclReserva = "0"
        End If
        mpclReserva &= mpclRsvCdFolApr & sAuxResv
        ssql = ssql & "'" & fSqlTexto(mpclReserva) & "',"

        ' The unsuffixed block's numeric and date values follow the same rules as in Salva. Blank
        ' dates become NULL.
        ssql = ssql & mpclESTpAcordo & ","
        If Trim(mpclESDtAcordo) = "" Then
            ssql = ssql & "NULL,"
        Else
            ssql = ssql & oLib.CR_FormatDataEdit(mpclESDtAcordo, mvarTipoBanco, "") & ","
        End If


        If Trim(mpclESDtEfAcConv) = "" Then
            ssql = ssql & "NULL,"
        Else
            ssql = ssql & oLib.CR_FormatDataEdit(mpclESDtEfAcConv, mvarTipoBanco, "") & ","
        End If
        ssql = ssql & "'" & fSqlTexto(mpclESDscAcConv) & "',"

        If Trim(mpclESDtLei) = "" Then
            ssql = ssql & "NULL,"
        Else
            ssql = ssql & oLib.CR_FormatDataEdit(mpclESDtLei, mvarTipoBanco, "") & ","
        End If
        ssql = ssql & "'" & fSqlTexto(mpclESNrLei) & "',"

        If Trim(mpclESDtEfLei) = "" Then
            ssql = ssql & "NULL,"
        Else
            ssql = ssql & oLib.CR_FormatDataEdit(mpclESDtEfLei, mvarTipoBanco, "") & ","
        End If

        ssql = ssql & "'" & fSqlTexto(mpclESCodFolhaCons) & "',"

        ssql = ssql & mpclESDataCompetenciaCons & ","

        If Trim(mpclDtInicVigencia) = "" Then
            ssql = ssql & "NULL,"
        Else
            ssql = ssql & oLib.CR_FormatDataEdit(mpclDtInicVigencia, mvarTipoBanco, "") & ","
        End If
        ssql = ssql & mpclESCaracFolhaCons & ","
        ' The closing parenthesis goes on the last listed value, pclESValidFolhaCons, to match the
        ' shorter column list.
        ssql = ssql & mpclESValidFolhaCons & ")"

        ' The statement runs only if the existence check found no row. Retorno 0 follows only if
        ' no error was raised.
        mvarCn.Execute(ssql)

        mvarRetorno = 0

Fecha:
        If rsIns Is Nothing Then
        Else
            rsIns.Close()
        End If
        rsIns = Nothing

        Exit Sub

Trata_Erro:

        ' Errors are reported under the name Salva, and Resume Fecha still closes the
        ' existence-check recordset.
        oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: Salva")
        mvarRetorno = 2
        Resume Fecha


    End Sub

    Public Property ESDataCompetenciaCons1() As Integer
        Get
            ' Block 1 reference competence. It is written unquoted by Salva only, and read as 0
            ' when NULL.
            ESDataCompetenciaCons1 = mpclESDataCompetenciaCons1
        End Get
        Set(ByVal Value As Integer)
            mpclESDataCompetenciaCons1 = Value
        End Set
    End Property

    Public Property ESInicVigenciaCons1() As Object
        Get
            ' Block 1 reference start date. "" is written as NULL by both Salva branches.
            ESInicVigenciaCons1 = mpclESInicVigenciaCons1
        End Get
        Set(ByVal Value As Object)
            mpclESInicVigenciaCons1 = Value
        End Set
    End Property

    Public Property ESCaracFolhaCons1() As Short
        Get
            ESCaracFolhaCons1 = mpclESCaracFolhaCons1
        End Get
        Set(ByVal Value As Short)
            mpclESCaracFolhaCons1 = Value
        End Set
    End Property

    Public Property ESValidFolhaCons1() As Short
        Get
            ESValidFolhaCons1 = mpclESValidFolhaCons1
        End Get
        Set(ByVal Value As Short)
            mpclESValidFolhaCons1 = Value
        End Set
    End Property

    Public Property ESTpAcordo1() As Short
        Get
            ESTpAcordo1 = mpclESTpAcordo1
        End Get
        Set(ByVal Value As Short)
            mpclESTpAcordo1 = Value
        End Set
    End Property

    Public Property ESDtAcordo1() As Object
        Get
            ESDtAcordo1 = mpclESDtAcordo1
        End Get
        Set(ByVal Value As Object)
            mpclESDtAcordo1 = Value
        End Set
    End Property


    Public Property ESDtEfAcConv1() As Object
        Get
            ESDtEfAcConv1 = mpclESDtEfAcConv1
        End Get
        Set(ByVal Value As Object)
            mpclESDtEfAcConv1 = Value
        End Set
    End Property

    Public Property EScompAcConv1() As String
        Get
            EScompAcConv1 = mpclEScompAcConv1
        End Get
        Set(ByVal Value As String)
            mpclEScompAcConv1 = Value
        End Set
    End Property

    Public Property ESDtLei1() As Object
        Get
            ESDtLei1 = mpclESDtLei1
        End Get
        Set(ByVal Value As Object)
            mpclESDtLei1 = Value
        End Set
    End Property

    Public Property ESNrLei1() As String
        Get
            ESNrLei1 = mpclESNrLei1
        End Get
        Set(ByVal Value As String)
            mpclESNrLei1 = Value
        End Set
    End Property

    Public Property ESDtEfLei1() As Object
        Get
            ESDtEfLei1 = mpclESDtEfLei1
        End Get
        Set(ByVal Value As Object)
            mpclESDtEfLei1 = Value
        End Set
    End Property

    Public Property ESremunSuc1() As Short
        Get
            ESremunSuc1 = mpclESremunSuc1
        End Get
        Set(ByVal Value As Short)
            mpclESremunSuc1 = Value
        End Set
    End Property

    Public Property ESDscAcConv1() As String
        Get
            ESDscAcConv1 = mpclESDscAcConv1
        End Get
        Set(ByVal Value As String)
            mpclESDscAcConv1 = Value
        End Set
    End Property

    Public Property ESSindAcordo1() As String
        Get
            ' Block 1 union or agreement text. It is quoted through fSqlTexto in both Salva
            ' branches and is read as "" when NULL.
            ESSindAcordo1 = mpclESSindAcordo1
        End Get
        Set(ByVal Value As String)
            mpclESSindAcordo1 = Value
        End Set
    End Property

    Public Property ESSindAcordo() As String
        Get
            ' Unsuffixed union or agreement text. Salva writes it and Salva2 does not.
            ESSindAcordo = mpclESSindAcordo
        End Get
        Set(ByVal Value As String)
            mpclESSindAcordo = Value
        End Set
    End Property



    ' campos acordo/convencao coletiva 2
    Public Property ESDataCompetenciaCons2() As Integer
        Get
            ' Block 2 reference competence, written unquoted by Salva only.
            ESDataCompetenciaCons2 = mpclESDataCompetenciaCons2
        End Get
        Set(ByVal Value As Integer)
            mpclESDataCompetenciaCons2 = Value
        End Set
    End Property

    Public Property ESInicVigenciaCons2() As Object
        Get
            ESInicVigenciaCons2 = mpclESInicVigenciaCons2
        End Get
        Set(ByVal Value As Object)
            mpclESInicVigenciaCons2 = Value
        End Set
    End Property

    Public Property ESCaracFolhaCons2() As Short
        Get
            ESCaracFolhaCons2 = mpclESCaracFolhaCons2
        End Get
        Set(ByVal Value As Short)
            mpclESCaracFolhaCons2 = Value
        End Set
    End Property

    Public Property ESValidFolhaCons2() As Short
        Get
            ESValidFolhaCons2 = mpclESValidFolhaCons2
        End Get
        Set(ByVal Value As Short)
            mpclESValidFolhaCons2 = Value
        End Set
    End Property

    Public Property ESTpAcordo2() As Short
        Get
            ESTpAcordo2 = mpclESTpAcordo2
        End Get
        Set(ByVal Value As Short)
            mpclESTpAcordo2 = Value
        End Set
    End Property

    Public Property ESDtAcordo2() As Object
        Get
            ESDtAcordo2 = mpclESDtAcordo2
        End Get
        Set(ByVal Value As Object)
            mpclESDtAcordo2 = Value
        End Set
    End Property


    Public Property ESDtEfAcConv2() As Object
        Get
            ESDtEfAcConv2 = mpclESDtEfAcConv2
        End Get
        Set(ByVal Value As Object)
            mpclESDtEfAcConv2 = Value
        End Set
    End Property

    Public Property EScompAcConv2() As String
        Get
            EScompAcConv2 = mpclEScompAcConv2
        End Get
        Set(ByVal Value As String)
            mpclEScompAcConv2 = Value
        End Set
    End Property

    Public Property ESDtLei2() As Object
        Get
            ESDtLei2 = mpclESDtLei2
        End Get
        Set(ByVal Value As Object)
            mpclESDtLei2 = Value
        End Set
    End Property

    Public Property ESNrLei2() As String
        Get
            ESNrLei2 = mpclESNrLei2
        End Get
        Set(ByVal Value As String)
            mpclESNrLei2 = Value
        End Set
    End Property

    Public Property ESDtEfLei2() As Object
        Get
            ESDtEfLei2 = mpclESDtEfLei2
        End Get
        Set(ByVal Value As Object)
            mpclESDtEfLei2 = Value
        End Set
    End Property

    Public Property ESremunSuc2() As Short
        Get
            ESremunSuc2 = mpclESremunSuc2
        End Get
        Set(ByVal Value As Short)
            mpclESremunSuc2 = Value
        End Set
    End Property

    Public Property ESDscAcConv2() As String
        Get
            ESDscAcConv2 = mpclESDscAcConv2
        End Get
        Set(ByVal Value As String)
            mpclESDscAcConv2 = Value
        End Set
    End Property

    Public Property ESSindAcordo2() As String
        Get
            ' Block 2 union or agreement text. It is the last value in Salva's insert.
            ESSindAcordo2 = mpclESSindAcordo2
        End Get
        Set(ByVal Value As String)
            mpclESSindAcordo2 = Value
        End Set
    End Property

    Public Sub New()
        ' The base constructor runs first, and then the empty initialize routine runs.
        MyBase.New()
        Class_Initialize_VB6()
    End Sub
    Public Overloads Sub Dispose() Implements System.IDisposable.Dispose
        ' Dispose(True) closes the held recordset. SuppressFinalize follows because the cleanup is
        ' already done.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
    ''' <summary>
    ''' Both Dispose paths only close the recordset.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        ' The disposing flag is ignored. Either path only closes and clears the recordset, leaving
        ' the connection from BD open.
        Class_Terminate_VB6()
    End Sub

End Class
