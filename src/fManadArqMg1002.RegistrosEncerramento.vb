' Finishes the MANAD file. It resolves an accounting code for a rubric, builds the closing block
' rows 9001, 9900, 9990 and 9999, and writes every stored MANAD row of the company to the open
' text file. The record builders share vrNrSeq and the Tt* counters with the rest of the form:
' 9900 reports counters that earlier generators filled, and 9990 and 9999 total what 9001 and 9900
' added to TtRegBl9. Calling them in the order 9001, 9900, 9990, 9999 keeps these totals right.
' fGravaTxMANAD runs last, after the rows are saved.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VBLibrary
Partial Friend Class fManadArqMg1002
    Inherits VB6Form

    '-----------------------------------------------------------------
    '| Variáveis Módulo:                         				                       |
    '-----------------------------------------------------------------
    '
    'Nome do Registro, dado pela versão do Sped/Manad
    '

    '-----------------------------------------------------------------
    '| Executa um comando SQL com parâmetros posicionais (?)         |
    '-----------------------------------------------------------------
    Private Function fExecutaSql(ByVal vrSql As String, ByVal ParamArray vrValores() As String) As Recordset
        Dim Cmd As New ADODB.Command
        Dim vrValor As String

        Cmd.ActiveConnection = HSIS.BDConexao
        Cmd.CommandType = CommandTypeEnum.adCmdText
        Cmd.CommandText = vrSql
        For Each vrItem As String In vrValores
            vrValor = "" & vrItem
            Cmd.Parameters.Append(Cmd.CreateParameter("", DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, Math.Max(1, Len(vrValor)), vrValor))
        Next
        fExecutaSql = Cmd.Execute()
    End Function

    '-----------------------------------------------------------------
    '| Identifica se é conta Sintética ou Analítica                  |
    '-----------------------------------------------------------------
    Private Function fGetContaAnalitica() As String
        Dim vrCodReservaCta As String
        Dim Rst As Recordset
        Dim Rst1 As Recordset

        On Error GoTo Erro_Lista

        ' Stays "NÃO" when no grouping row matches, when the structure is reserved ("1"), or when
        ' neither optConta option is set. It becomes "" when no account matches or an error
        ' occurs.
        fGetContaAnalitica = "NÃO"

        ' Sql is not declared here, so this uses the form-level variable. The group code and
        ' rubric code are concatenated into the text, while the three ? values are bound by
        ' fExecutaSql in the order they appear.
        Sql = "SELECT * FROM GRUPAMENTO_CONTABILIZACAO, GRUPAMENTO_RUBRICA, CONTA_ESTRUTURA"
        Sql = Sql & " WHERE gcoCodEmpresa = ?"
        Sql = Sql & " AND gcoCodEmpresa = grrCodEmpresa"
        Sql = Sql & " AND gcoCodGrupo = grrCodGrupo"
        Sql = Sql & " AND gcoCodSubGrupo = grrCodSubGrupo"
        Sql = Sql & " AND gcoCodGrupo = " & CStr(vrCodGrupoCtb)
        Sql = Sql & " AND gcoCodPlanoContas = ?"

        Sql = Sql & " AND gcoCodContaEstrutMestra = cstCodContaEstrutMestra"
        Sql = Sql & " AND cstCodEmpresa = ?"
        Sql = Sql & " AND gcoCodPlanoContas = cstCodPlanoContas"

        Sql = Sql & " AND grrCodigoRubrica = " & dset.Fields("finCodigoRubrica").Value

        Rst1 = fExecutaSql(Sql, "" & CR77Lib.P_EmpRubrica, "" & vrTpPlano, "" & CR77Lib.P_EmpPlnContbl)

        ' Only the first matching grouping row is used to pick the account structure.
        If Not Rst1.EOF Then
            If IsDBNull(Rst1.Fields("cstReserva").Value) Then
                vrCodReservaCta = ""
            Else
                vrCodReservaCta = Trim(Rst1.Fields("cstReserva").Value)
            End If
            ' Each condition added below that has a ? must be followed by a vrParams.Add in the
            ' same order, because parameters are positional.
            If vrCodReservaCta <> "1" Then
                Dim vrParams As New System.Collections.Generic.List(Of String)
                Sql = "SELECT * FROM CONTA_CONTABIL"
                Sql = Sql & " WHERE ccoCodEmpresa = ?"
                vrParams.Add("" & Rst1.Fields("cstCodEmpresa").Value)
                Sql = Sql & " AND ccoCodPlanoContas = ?"
                vrParams.Add("" & Rst1.Fields("gcoCodPlanoContas").Value)
                Sql = Sql & " AND ccoCodContaEstrutMestra = ?"
                vrParams.Add("" & Rst1.Fields("gcoCodContaEstrutMestra").Value)

                Sql = Sql & " AND (ccoCaracOrgEmpresa = '000' OR ccoCaracOrgEmpresa = ?)"
                vrParams.Add("" & HSIS.CodEmpresa)
                ' The organizational characteristic picks the branch and cost-center filter. Codes
                ' 5, 6 and 16 match the employee's branch with the placeholder cost center. Codes
                ' 7 and 20 match the branch and the K200 cost center. Any other code uses branch 0
                ' and the placeholder.
                Select Case Rst1.Fields("cstCaractOrganiz").Value
                    Case 5, 6, 16
                        Sql = Sql & " AND ccoCaracOrgFilial = " & dsethd.Fields("fihNroFilial").Value
                        Sql = Sql & " AND ccoCaracOrgCentroCusto = 'XXXXXXXXXXXXXXXXX'"
                    Case 7, 20
                        Sql = Sql & " AND ccoCaracOrgFilial = " & dsethd.Fields("fihNroFilial").Value
                        Sql = Sql & " AND ccoCaracOrgCentroCusto = ?"
                        vrParams.Add("" & RegK200.COD_CCUS)
                    Case Else
                        Sql = Sql & " AND ccoCaracOrgFilial = 0"
                        Sql = Sql & " AND ccoCaracOrgCentroCusto = 'XXXXXXXXXXXXXXXXX'"
                End Select

                ' For each functional characteristic, a flag of 1 matches the employee's own value
                ' from dsethd. Any other flag matches the fixed placeholder value stored for
                ' accounts that do not vary by that characteristic.
                If Rst1.Fields("cstIdCaracFuncTipoSalar").Value = 1 Then
                    Sql = Sql & " AND ccoCaracFuncTipoSalar = ?"
                    vrParams.Add("" & dsethd.Fields("fihTipoSalario").Value)
                Else
                    Sql = Sql & " AND ccoCaracFuncTipoSalar = 'X'"
                End If
                If Rst1.Fields("cstIdCaracFuncCodReceb").Value = 1 Then
                    Sql = Sql & " AND ccoCaracFuncCodReceb = ?"
                    vrParams.Add("" & dsethd.Fields("fihCodRecebimento").Value)
                Else
                    Sql = Sql & " AND ccoCaracFuncCodReceb = 'X'"
                End If
                If Rst1.Fields("cstIdCaracFuncTipoPessoa").Value = 1 Then
                    Sql = Sql & " AND ccoCaracFuncTipoPessoa = ?"
                    vrParams.Add("" & dsethd.Fields("fihTipoPessoa").Value)
                Else
                    Sql = Sql & " AND ccoCaracFuncTipoPessoa = 'XX'"
                End If
                If Rst1.Fields("cstIdCaracFuncCodMaoObra").Value = 1 Then
                    Sql = Sql & " AND ccoCaracFuncCodMaoObra = ?"
                    vrParams.Add("" & dsethd.Fields("fihCodMaoObra").Value)
                Else
                    Sql = Sql & " AND ccoCaracFuncCodMaoObra = 'XX'"
                End If

                Rst = fExecutaSql(Sql, vrParams.ToArray())
                ' The first matching account supplies either the exported code (option 0) or the
                ' MANAD code (option 1).
                If Rst.EOF Then
                    fGetContaAnalitica = ""
                ElseIf optConta(0).Value = True Then
                    fGetContaAnalitica = Trim("" & Rst.Fields("ccoCodContabilExportado").Value)
                ElseIf optConta(1).Value = True Then
                    fGetContaAnalitica = Trim("" & Rst.Fields("ccoCodContabilManad").Value)
                End If
            End If
        End If

Fim:

        ' Rst stays Nothing when the structure is reserved, so both recordsets are checked before
        ' closing.
        If Not Rst1 Is Nothing Then
            Rst1.Close()
        End If
        Rst1 = Nothing
        If Not Rst Is Nothing Then
            Rst.Close()
        End If
        Rst = Nothing

        Exit Function
Erro_Lista:

        ' A handler result of 4 retries the failing statement and 5 continues after it. Any other
        ' result returns "" and goes through the cleanup at Fim.
        Select Case oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração MANAD-Conta Analítica")
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGetContaAnalitica = ""
        Resume Fim
        Resume
    End Function

    '-----------------------------------------------------------------
    '| Grava os registros do Manad em arquivo texto                  |
    '-----------------------------------------------------------------
    Private Function fGravaTxMANAD() As Short
        Dim vrRetorno As Short
        Dim Sql As String
        Dim i As Short
        Dim vrLinX As String
        Dim ITotalLinhas As Integer
        Dim vrPercentual As Single
        Dim ICont As Integer
        Dim vrTamanho As Short
        Dim vrCampoTx As String
        Dim vrCaracter As String

        On Error GoTo Erro_MANAD

        ' The row count is read first so the progress bar can advance by a fixed share per row.
        Sql = "SELECT Count(*) AS C FROM MANAD WHERE manCodEmpresa = ?"
        dset = fExecutaSql(Sql, "" & HSIS.CodEmpresa)

        'L100, Manad (V.1.0.0.2./V.1.0.0.3.), Carrega Dataset
        ITotalLinhas = 0
        If Not dset.EOF Then
            ' Prefixing "0" turns a count of 42 into "042", which converts to 42. A null count
            ' becomes "0".
            ITotalLinhas = 0 & dset.Fields("c").Value
        End If
        ' With no rows, a message is shown and the function leaves through Fim without writing
        ' anything.
        If ITotalLinhas = 0 Then
            vrRetorno = oErr.CR_Msg(16, 16, "Crítica")
            GoTo Fim
        End If
        ' Example: 400 rows gives 0.25 per row, so progress reaches 50 after 200 rows.
        vrPercentual = 100 / ITotalLinhas

        ICont = 0

        Sql = "SELECT * FROM MANAD WHERE manCodEmpresa = ?"

        ' manChaveAux4 is the first sort key, so rows are grouped by it before the main key.
        ' manNroSequencia keeps rows that share all keys in the order they were saved.
        Sql = Sql & " ORDER BY manChaveAux4, manChavePrincipal, manChaveAux1, manChaveAux2, manChaveAux3, manNroSequencia ASC"
        dset.Close()
        dset = Nothing
        dset = fExecutaSql(Sql, "" & HSIS.CodEmpresa)

        'L100, Manad (V.1.0.0.2./V.1.0.0.3.), Carrega Dataset
        vrRetorno = CR_fSetProgresso("Manad (V.1.0.0.2./V.1.0.0.3.)...", 2, "Inicializando Fase 2/2... ", "", 0)

        Do While Not dset.EOF

            ' Text is trimmed before conversion, so leading and trailing blanks never reach the
            ' file.
            vrLinX = Trim(dset.Fields("manRegParte1").Value)
            vrTamanho = VB6Methods.Len6(vrLinX)

            If vrTamanho > 0 Then
                vrCampoTx = ""
                ' Each "_" becomes a "|". A space is dropped while the text built so far ends in
                ' "|", so all spaces after a separator vanish and other spaces stay. Example:
                ' "K100_  12_AB" becomes "K100|12|AB".
                For i = 1 To vrTamanho
                    vrCaracter = Mid(vrLinX, i, 1)
                    If vrCaracter = "_" Then
                        vrCampoTx = vrCampoTx & "|"
                    ElseIf vrCaracter <> " " Or Strings.Right(vrCampoTx, 1) <> "|" Then
                        vrCampoTx = vrCampoTx & vrCaracter
                    End If
                Next

                vrLinX = vrCampoTx
            End If

            ' ArqMagto must already be open for output. Each stored row becomes exactly one line.
            VB6FileMethods.FilePrintLine6(ArqMagto, vrLinX)

            ICont = ICont + 1
            vrRetorno = CR_fSetProgresso("Manad (V.1.0.0.2./V.1.0.0.3.)...", 1, "Processando Fase 2/2...", "", ICont * vrPercentual)

            dset.MoveNext()

        Loop

        fGravaTxMANAD = 0

Fim:

        ' dset is closed on both the success path and the error path. An error leaves the function
        ' returning -1.
        If Not dset Is Nothing Then dset.Close()
        dset = Nothing
        Sql = ""

        Exit Function
Erro_MANAD:

        vrRetorno = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Gravação MANAD")

        Select Case vrRetorno
            Case 4
                Resume
            Case 5
                Resume Next
        End Select

        fGravaTxMANAD = -1
        Resume Fim
    End Function

    '-----------------------------------------------------------------
    '| Grava o Registro 9001 - Cadastrado na Memória                 |
    '-----------------------------------------------------------------
    Private Function fGeraReg9001() As Short

        On Error GoTo Erro_Reg9001

        ' Each saved row takes the next sequence number, which fGravaTxMANAD uses as the last sort
        ' key.
        vrNrSeq = vrNrSeq + 1
        Reg9001.REG.Value = "9001"
        Reg9001.IND_MOV = "0"
        ' Produces the line "9001|0".
        Reg9001x = Reg9001.REG.Value & "|" & Reg9001.IND_MOV
        With oMan
            .CodEmpresa = HSIS.CodEmpresa
            .ChavePrincipal = "9001"
            .NroSequencia = vrNrSeq
            .ChaveAux1 = "1"
            .ChaveAux2 = "1"
            .ChaveAux3 = "1"
            ' ChaveAux4 "9" is shared by all the closing rows built here, so they sort together by
            ' that first key.
            .ChaveAux4 = "9"
            .RegParte1 = Reg9001x
            ' A failed save returns -1 before the counters below change, so a failed 9001 is never
            ' counted.
            .Salva(1)

            If .Retorno <> 0 Then
                fGeraReg9001 = -1
                Exit Function
            End If
        End With

        ' TtRegBl9 gathers the lines of the closing block. fGeraReg9990 reports it and
        ' fGeraReg9999 adds it to the file total.
        TtReg9001 = TtReg9001 + 1

        TtRegBl9 = TtRegBl9 + 1

        '! Legenda.: Sucesso - Retorno de funções/métodos self-explanatory

        fGeraReg9001 = 0
Fim:

        Exit Function
Erro_Reg9001:

        ' Same handling as the other builders: 4 retries, 5 continues, and anything else returns
        ' -1.
        Select Case oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração MANAD Reg. 9001")
            Case 4
                Resume
            Case 5
                Resume Next
        End Select

        fGeraReg9001 = -1
        GoTo Fim
    End Function

    '-----------------------------------------------------------------
    '| Grava o Registro 9900 - Cadastrado na Memória                 |
    '-----------------------------------------------------------------
    Private Function fGeraReg9900() As Short
        Dim i As Short

        On Error GoTo Erro_Reg9900

        ' Writes one 9900 line for each of the 16 record types below, each with its own sequence
        ' number.
        For i = 1 To 16

            vrNrSeq = vrNrSeq + 1

            ' Both counters rise before the save. A failed save in a later iteration still leaves
            ' this line counted.
            TtReg9900 = TtReg9900 + 1

            TtRegBl9 = TtRegBl9 + 1

            Reg9900.REG.Value = "9900"
            Select Case i
                Case 1
                    Reg9900.REG_BLC.Value = "0000"
                    Reg9900.QTD_REG_BLC = CStr(TtReg0000)
                Case 2
                    Reg9900.REG_BLC.Value = "0001"
                    Reg9900.QTD_REG_BLC = CStr(TtReg0001)
                Case 3
                    Reg9900.REG_BLC.Value = "0100"
                    Reg9900.QTD_REG_BLC = CStr(TtReg0100)
                Case 4
                    Reg9900.REG_BLC.Value = "0990"
                    Reg9900.QTD_REG_BLC = CStr(TtReg0990)
                Case 5
                    Reg9900.REG_BLC.Value = "K001"
                    Reg9900.QTD_REG_BLC = CStr(TtRegK001)
                Case 6
                    Reg9900.REG_BLC.Value = "K050"
                    Reg9900.QTD_REG_BLC = CStr(TtRegK050)
                Case 7
                    Reg9900.REG_BLC.Value = "K100"
                    Reg9900.QTD_REG_BLC = CStr(TtRegK100)
                Case 8
                    Reg9900.REG_BLC.Value = "K150"
                    Reg9900.QTD_REG_BLC = CStr(TtRegK150)
                Case 9
                    Reg9900.REG_BLC.Value = "K200"
                    Reg9900.QTD_REG_BLC = CStr(TtRegK200)
                Case 10
                    Reg9900.REG_BLC.Value = "K250"
                    Reg9900.QTD_REG_BLC = CStr(TtRegK250)
                Case 11
                    Reg9900.REG_BLC.Value = "K300"
                    Reg9900.QTD_REG_BLC = CStr(TtRegK300)
                Case 12
                    Reg9900.REG_BLC.Value = "K990"
                    Reg9900.QTD_REG_BLC = CStr(TtRegK990)
                Case 13
                    Reg9900.REG_BLC.Value = "9001"
                    Reg9900.QTD_REG_BLC = CStr(TtReg9001)
                Case 14
                    Reg9900.REG_BLC.Value = "9900"
                    ' 9900 reports 16, the number of loop iterations. 9990 and 9999 are each
                    ' reported as 1 because those records are generated later.
                    Reg9900.QTD_REG_BLC = CStr(16)
                Case 15
                    Reg9900.REG_BLC.Value = "9990"
                    Reg9900.QTD_REG_BLC = CStr(1)
                Case 16
                    Reg9900.REG_BLC.Value = "9999"
                    Reg9900.QTD_REG_BLC = CStr(1)
            End Select
            ' Example line: "9900|K200|37" when TtReg0200 counted 37 rows of that type.
            Reg9900x = Reg9900.REG.Value & "|" & Reg9900.REG_BLC.Value & "|" & Reg9900.QTD_REG_BLC
            With oMan
                .CodEmpresa = HSIS.CodEmpresa
                .ChavePrincipal = "9900"
                .NroSequencia = vrNrSeq
                .ChaveAux1 = "1"
                .ChaveAux2 = "1"
                .ChaveAux3 = "1"
                .ChaveAux4 = "9"
                .RegParte1 = Reg9900x
                .Salva(1)

                ' The first failed save stops the loop, so the remaining 9900 lines are never
                ' saved.
                If .Retorno <> 0 Then
                    fGeraReg9900 = -1
                    Exit Function
                End If
            End With

        Next i

        fGeraReg9900 = 0
Fim:

        Exit Function
Erro_Reg9900:

        Select Case oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração MANAD Reg. 9900")
            Case 4
                Resume
            Case 5
                Resume Next
        End Select

        fGeraReg9900 = -1
        GoTo Fim
    End Function

    '-----------------------------------------------------------------
    '| Grava o Registro 9990 - Cadastrado na Memória                 |
    '-----------------------------------------------------------------
    Private Function fGeraReg9990() As Short

        On Error GoTo Erro_Reg9990

        vrNrSeq = vrNrSeq + 1

        TtReg9990 = TtReg9990 + 1

        ' Adds 2 to count this 9990 line and the 9999 line that follows, since fGeraReg9999 does
        ' not touch TtRegBl9. Example: 1 (9001) plus 16 (9900) plus 2 gives 19.
        TtRegBl9 = TtRegBl9 + 2

        Reg9990.REG.Value = "9990"
        ' The total reported here depends on fGeraReg9001 and fGeraReg9900 having already run.
        Reg9990.QTD_LIN_9 = CStr(TtRegBl9)
        Reg9990x = Reg9990.REG.Value & "|" & Reg9990.QTD_LIN_9
        With oMan
            .CodEmpresa = HSIS.CodEmpresa
            .ChavePrincipal = "9990"
            .NroSequencia = vrNrSeq
            .ChaveAux1 = "1"
            .ChaveAux2 = "1"
            .ChaveAux3 = "1"
            .ChaveAux4 = "9"
            .RegParte1 = Reg9990x
            .Salva(1)

            If .Retorno <> 0 Then
                fGeraReg9990 = -1
                Exit Function
            End If
        End With

        '! Legenda.: Sucesso - Retorno de funções/métodos self-explanatory

        fGeraReg9990 = 0
Fim:

        Exit Function
Erro_Reg9990:

        ' A result of 4 retries, 5 continues, and anything else returns -1.
        Select Case oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração MANAD Reg. 9990")
            Case 4
                Resume
            Case 5
                Resume Next
        End Select

        fGeraReg9990 = -1
        GoTo Fim
    End Function

    '-----------------------------------------------------------------
    '| Grava o Registro 9999 - Cadastrado na Memória                 |
    '-----------------------------------------------------------------
    Private Function fGeraReg9999() As Short

        On Error GoTo Erro_Reg9999

        vrNrSeq = vrNrSeq + 1

        TtReg9999 = TtReg9999 + 1

        Reg9999.REG.Value = "9999"
        ' Total file lines are the sum of the block 0, block K and block 9 counters. Example: 5 +
        ' 120 + 19 gives 124.
        Reg9999.QTD_LIN = CStr(TtRegBl0 + TtRegBlK + TtRegBl9)
        Reg9999x = Reg9999.REG.Value & "|" & Reg9999.QTD_LIN
        With oMan
            .CodEmpresa = HSIS.CodEmpresa
            .ChavePrincipal = "9999"
            .NroSequencia = vrNrSeq
            .ChaveAux1 = "1"
            .ChaveAux2 = "1"
            .ChaveAux3 = "1"
            .ChaveAux4 = "9"
            .RegParte1 = Reg9999x
            .Salva(1)

            ' A failed save returns -1, but TtReg9999 has already been incremented.
            If .Retorno <> 0 Then
                fGeraReg9999 = -1
                Exit Function
            End If
        End With

        '! Legenda.: Sucesso - Retorno de funções/métodos self-explanatory

        fGeraReg9999 = 0
Fim:

        Exit Function
Erro_Reg9999:

        ' A result of 4 retries, 5 continues, and anything else returns -1.
        Select Case oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração MANAD Reg. 9999")
            Case 4
                Resume
            Case 5
                Resume Next
        End Select

        fGeraReg9999 = -1
        GoTo Fim
    End Function
End Class
