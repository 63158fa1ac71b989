' Builds the closing records of the MANAD file and writes the finished file: K150 and K200 rows
' for block K, then the 9000, 9900, 9990 and 9999 rows for block 9, each stored as a row of the
' MANAD table through oMan.Salva. fGravaTxMANAD then reads every stored row for the company back
' in key order and prints one text line per row to ArqMagto. The generators share vrNrSeq, the
' per-type counters TtReg*, the block totals TtRegBl0, TtRegBlK and TtRegBl9, the dset recordset
' and Sql. Counts are read as soon as a row is built, so every block-0 and block-K generator and
' fGeraReg9000 must run before fGeraReg9900, fGeraReg9990 must run before fGeraReg9999, and
' fGravaTxMANAD must run last. Each generator returns 0 when nothing is assigned and -1 when a
' save fails or an error is not resumed.
Partial Friend Class fManadArqMg
    Inherits VBLibrary.VB6Form

    Public WithEvents Frame10 As VBLibrary.VB6Frame
    Public WithEvents txeDtIniServ As VBLibrary.VB6MaskEdBox
    Public WithEvents txeDtFimServ As VBLibrary.VB6MaskEdBox
    Public WithEvents Label22 As VBLibrary.VB6Label
    Public WithEvents Label15 As VBLibrary.VB6Label
    Public WithEvents txFax As VBLibrary.VB6TextBox
    Public WithEvents CMDialog1_old As VBLibrary.VB6CommonDialog
    Public WithEvents cmdGeraArquivo As VBLibrary.VB6CommandButton
    Public WithEvents PL1 As CRPLst80.PL
    Public WithEvents CRTBAR1 As CRToolBar80.CRTBAR

    '=================================================================
    ' VARIAVEIS GLOBAIS dECLARADAS
    '=================================================================


    ' AJUSTA VALOR POR PARÂMETRO
    ' VERIFICA SE HÁ NUMEROS A SEREM DESPREZADOS ANTES DO INICIO QUANDO FOR VALOR NA FORMATACAO BRASILEIRA
    Private Function fAjustaValor(ByVal pValor As String) As String
        Dim Retorno As Short
        Dim Desprezar As Boolean
        Dim ContadorLetras As Short
        Dim ValorAjustado As String
        On Error GoTo vErro

        ' Zeros are dropped only while Desprezar is still True, and the first character that is
        ' not "0" sets it to False, so only leading zeros go. Example: "000120,50" gives "120,50".
        ' A leading space or sign also counts as that first character, so " 0012" is returned
        ' unchanged.
        Desprezar = True
        ValorAjustado = ""
        ContadorLetras = VBLibrary.VB6Methods.Len6(pValor)
        For I As Short = 1 To ContadorLetras
            If Mid(pValor, I, 1) = "0" Then
                If Desprezar Then
                Else
                    ValorAjustado = ValorAjustado & Mid(pValor, I, 1)
                End If
            Else
                If Mid(pValor, I, 1) = "," Then
                    ' When a comma is reached with nothing kept yet, a "0" goes in front of it, so
                    ' "0000,75" gives "0,75" and not ",75".
                    If ValorAjustado = "" Then
                        ValorAjustado = ValorAjustado & "0" & Mid(pValor, I, 1)
                    Else
                        ValorAjustado = ValorAjustado & Mid(pValor, I, 1)
                    End If
                Else
                    ValorAjustado = ValorAjustado & Mid(pValor, I, 1)
                End If
                Desprezar = False
            End If
        Next

        ' An input made only of zeros, or an empty input, returns an empty string and not "0".
        fAjustaValor = ValorAjustado
        Exit Function

vErro:
        ' The error handler returns 4 to retry the failing statement with Resume, or 5 to skip it
        ' with Resume Next. Any other value ends the function with the fallback below.
        Retorno = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Ajusta Valor")
        Select Case Retorno
            Case 4
                'Continua Execução
                Resume
            Case 5
                Resume Next
        End Select
        fAjustaValor = "0,00"
        Exit Function

    End Function

    ' GRAVA INFORMAÇÕES NO TEXTO MAGTO
    Private Function fGravaTxMANAD() As Short

        On Error GoTo vErro

        Dim Retorno As Short
        Dim Sql As String
        Dim I As Short
        Dim Texto As String
        Dim contador As Integer
        Dim intervalo As Single
        Dim Progride As Integer
        Dim TamLin As Short
        Dim vrCampoTx As String
        Dim vrCaracter As String

        ' Counts the company's MANAD rows first so the progress step can be sized before the real
        ' read.
        Sql = "SELECT Count(*) AS C FROM MANAD " _
            & "WHERE manCodEmpresa ='" & Replace(CR77LibLogin.HSIS.CodEmpresa, "'", "''") & "'"
        dset = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)
        contador = 0
        If Not dset.EOF Then
            ' Concatenating with "0" turns a Null count into "0", and the result is converted back
            ' to Integer. A count of 37 becomes "037", which gives 37.
            contador = 0 & dset.Fields("c").Value
        End If

        ' With no rows, only the message is shown and nothing is printed. The function result
        ' stays at its default of 0, and dset is closed at LERRO.
        If contador = 0 Then
            Retorno = CR77Lib.oErr.CR_Msg(16, 16, "Crítica")
        Else

            ' Each row adds intervalo percent of progress. With 400 rows the step is 0.25, so
            ' after row 200 the bar shows CShort(200 * 0.25) = 50.
            intervalo = 100 / contador
            Progride = 0

            Sql = "SELECT * FROM MANAD " _
                & "WHERE manCodEmpresa ='" & Replace(CR77LibLogin.HSIS.CodEmpresa, "'", "''") & "'"
            ' ChaveAux4 is sorted first, so it fixes the block order in the file. K rows saved
            ' with "3" come before block-9 rows saved with "9". Inside block 9 the keys "9000",
            ' "9900", "9990" and "9999" sort as text in that order.
            Sql = Sql & " ORDER BY manChaveAux4, manChavePrincipal, manChaveAux1, manChaveAux2, manChaveAux3, manNroSequencia ASC"
            ' The count recordset is closed before dset is reused for the detail query.
            dset.Close()
            dset = Nothing
            dset = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)

            Retorno = CR77LibView.CR_fSetProgresso("Portaria MPS/SRP 58/2005...", 2, "Inicializando Fase 2/2... ", "", 0)

            Do
                If dset.EOF Then
                    Exit Do
                End If

                Texto = Trim(dset.Fields("manRegParte1").Value)
                TamLin = VBLibrary.VB6Methods.Len6(Texto)
                If TamLin > 0 Then
                    vrCampoTx = ""
                    For I = 1 To TamLin
                        vrCaracter = Mid(Texto, I, 1)
                        If vrCaracter = "_" Then
                            vrCampoTx = vrCampoTx & "|"
                        Else
                            ' Spaces right after a bar are skipped, and a run of them all goes,
                            ' because vrCampoTx still ends in "|". Spaces before an underscore stay.
                            ' Every underscore becomes a bar, including one inside field text.
                            ' Example: "K150_ 123_ ABC" gives "K150|123|ABC".
                            If vrCaracter = " " And Strings.Right(vrCampoTx, 1) = "|" Then
                            Else
                                vrCampoTx = vrCampoTx & vrCaracter
                            End If
                        End If
                    Next
                    Texto = vrCampoTx
                End If

                ' Each row becomes one line, whether or not it was rewritten. A row whose trimmed
                ' text is empty still prints an empty line.
                VBLibrary.VB6FileMethods.FilePrintLine6(ArqMagto, Texto)

                Progride = Progride + 1
                Retorno = CR77LibView.CR_fSetProgresso("Portaria MPS/SRP 58/2005...", 1, "Processando Fase 2/2...", "", CShort(Progride * intervalo))

                dset.MoveNext()
            Loop
            fGravaTxMANAD = 0
        End If

LERRO:
        ' LERRO is reached after a normal finish and also through Resume LERRO from the handler,
        ' so the recordset is closed on both paths.
        If Not dset Is Nothing Then
            dset.Close()
        End If
        dset = Nothing
        Sql = ""
        Exit Function

vErro:
        Retorno = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Gravação MANAD")
        Select Case Retorno
            Case 4
                'Continua Execução
                Resume
            Case 5
                Resume Next
        End Select

        fGravaTxMANAD = -1
        ' Resume LERRO clears the error state and runs the cleanup, so the -1 result is returned
        ' with dset closed.
        Resume LERRO

    End Function

    ' Gera o Registro 9000
    ' _____________________________________________________________________________
    Private Function fGeraReg9000() As Short
        On Error GoTo vErro

        ' Writes the single block-9 opening line "9000|0". Its ChaveAux4 is "9", the same as every
        ' other block-9 row.
        vrNrSeq += 1
        Reg9000.REG.Value = "9000"
        Reg9000.IND_MOV = "0"
        Reg9000x = Reg9000.REG.Value & "|" & Reg9000.IND_MOV

        With oMan
            .CodEmpresa = CR77LibLogin.HSIS.CodEmpresa
            .ChavePrincipal = "9000"
            .NroSequencia = vrNrSeq
            .ChaveAux1 = "1"
            .ChaveAux2 = "1"
            .ChaveAux3 = "1"
            .ChaveAux4 = "9"
            .RegParte1 = Reg9000x
            ' A nonzero Retorno after Salva returns -1 at once, before the counters are raised.
            .Salva(1)
            If .Retorno <> 0 Then
                fGeraReg9000 = -1
                Exit Function
            End If
        End With

        ' TtReg9000 is reported by fGeraReg9900, and TtRegBl9 is used as the starting total for
        ' fGeraReg9990.
        TtReg9000 += 1
        TtRegBl9 += 1

        Exit Function

vErro:
        Dim Retorno As Short

        Retorno = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração MANAD Reg. 9000")
        Select Case Retorno
            Case 4
                'Continua Execução
                Resume
            Case 5
                Resume Next
        End Select

        fGeraReg9000 = -1

        Exit Function

    End Function

    ' Gera o Registro 9900 [ Registro de Identificação dos Tipos de Registros do Arquivo ]
    ' _____________________________________________________________________________
    Private Function fGeraReg9900() As Short
        On Error GoTo vErro

        Dim WFlag_Reg9900 As Short

        ' Writes one 9900 line for each of the 16 record types listed below, with the types fixed
        ' and taken in this order. Types that never occurred are still listed, with whatever their
        ' counter holds.
        For WFlag_Reg9900 = 1 To 16

            ' The counters go up before the save, so a failed save partway through leaves them
            ' already raised for that pass.
            vrNrSeq += 1
            TtReg9900 += 1
            TtRegBl9 += 1

            Reg9900.REG.Value = "9900"

            If WFlag_Reg9900 = 1 Then
                Reg9900.REG_BLC.Value = "0000"
                Reg9900.QTD_REG_BLC = TtReg0000
            Else
                If WFlag_Reg9900 = 2 Then
                    Reg9900.REG_BLC.Value = "0001"
                    Reg9900.QTD_REG_BLC = TtReg0001
                Else
                    If WFlag_Reg9900 = 3 Then
                        Reg9900.REG_BLC.Value = "0100"
                        Reg9900.QTD_REG_BLC = TtReg0100
                    Else
                        If WFlag_Reg9900 = 4 Then
                            Reg9900.REG_BLC.Value = "0990"
                            Reg9900.QTD_REG_BLC = TtReg0990
                        Else
                            If WFlag_Reg9900 = 5 Then
                                Reg9900.REG_BLC.Value = "K001"
                                Reg9900.QTD_REG_BLC = TtRegK001
                            Else
                                If WFlag_Reg9900 = 6 Then
                                    Reg9900.REG_BLC.Value = "K050"
                                    Reg9900.QTD_REG_BLC = TtRegK050
                                Else
                                    If WFlag_Reg9900 = 7 Then
                                        Reg9900.REG_BLC.Value = "K100"
                                        Reg9900.QTD_REG_BLC = TtRegK100
                                    Else
                                        If WFlag_Reg9900 = 8 Then
                                            Reg9900.REG_BLC.Value = "K150"
                                            Reg9900.QTD_REG_BLC = TtRegK150
                                        Else
                                            If WFlag_Reg9900 = 9 Then
                                                Reg9900.REG_BLC.Value = "K200"
                                                Reg9900.QTD_REG_BLC = TtRegK200
                                            Else
                                                If WFlag_Reg9900 = 10 Then
                                                    Reg9900.REG_BLC.Value = "K250"
                                                    Reg9900.QTD_REG_BLC = TtRegK250
                                                Else
                                                    If WFlag_Reg9900 = 11 Then
                                                        Reg9900.REG_BLC.Value = "K300"
                                                        Reg9900.QTD_REG_BLC = TtRegK300
                                                    Else
                                                        If WFlag_Reg9900 = 12 Then
                                                            Reg9900.REG_BLC.Value = "K990"
                                                            Reg9900.QTD_REG_BLC = TtRegK990
                                                        Else
                                                            If WFlag_Reg9900 = 13 Then
                                                                Reg9900.REG_BLC.Value = "9000"
                                                                Reg9900.QTD_REG_BLC = TtReg9000
                                                            Else
                                                                If WFlag_Reg9900 = 14 Then
                                                                    Reg9900.REG_BLC.Value = "9900"
                                                                    ' The 9900 count is fixed at 16 because this loop
                                                                    ' always writes exactly 16 rows when every save
                                                                    ' succeeds.
                                                                    Reg9900.QTD_REG_BLC = 16
                                                                Else
                                                                    If WFlag_Reg9900 = 15 Then
                                                                        Reg9900.REG_BLC.Value = "9990"
                                                                        ' 9990 and 9999 are each reported as one line,
                                                                        ' because fGeraReg9990 and fGeraReg9999 each write a
                                                                        ' single row.
                                                                        Reg9900.QTD_REG_BLC = 1
                                                                    Else
                                                                        If WFlag_Reg9900 = 16 Then
                                                                            Reg9900.REG_BLC.Value = "9999"
                                                                            Reg9900.QTD_REG_BLC = 1
                                                                        End If
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' Example: the K150 pass with TtRegK150 = 12 produces "9900|K150|12".
            Reg9900x = Reg9900.REG.Value & "|" & Reg9900.REG_BLC.Value & "|" & Reg9900.QTD_REG_BLC

            With oMan
                .CodEmpresa = CR77LibLogin.HSIS.CodEmpresa
                .ChavePrincipal = "9900"
                .NroSequencia = vrNrSeq
                .ChaveAux1 = "1"
                .ChaveAux2 = "1"
                .ChaveAux3 = "1"
                .ChaveAux4 = "9"
                .RegParte1 = Reg9900x
                .Salva(1)
                If .Retorno <> 0 Then
                    fGeraReg9900 = -1
                    Exit Function
                End If
            End With

        Next WFlag_Reg9900

        Exit Function

vErro:
        Dim Retorno As Short

        Retorno = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração MANAD Reg. 9900")
        Select Case Retorno
            Case 4
                'Continua Execução
                Resume
            Case 5
                Resume Next
        End Select

        fGeraReg9900 = -1

        Exit Function

    End Function

    ' Gera o Registro 9990 [ Encerramento do Bloco 9 ]
    ' _____________________________________________________________________________
    Private Function fGeraReg9990() As Short
        On Error GoTo vErro

        vrNrSeq += 1
        TtReg9990 += 1
        ' Adds 2 so the total covers this 9990 line and the 9999 line that fGeraReg9999 writes
        ' later. After 9000 (1) and sixteen 9900 rows, TtRegBl9 is 17, and it becomes 19 here,
        ' giving "9990|19".
        TtRegBl9 += 2

        Reg9990.REG.Value = "9990"
        ' QTD_LIN_9 is taken after the increment, so it already counts the closing 9999 line.
        Reg9990.QTD_LIN_9 = TtRegBl9
        Reg9990x = Reg9990.REG.Value & "|" & Reg9990.QTD_LIN_9

        With oMan
            .CodEmpresa = CR77LibLogin.HSIS.CodEmpresa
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

        Exit Function

vErro:
        Dim Retorno As Short

        Retorno = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração MANAD Reg. 9990")
        Select Case Retorno
            Case 4
                'Continua Execução
                Resume
            Case 5
                Resume Next
        End Select

        fGeraReg9990 = -1

        Exit Function

    End Function

    ' Gera o Registro 9999 [ Encerramento do Arquivo Digital ]
    ' _____________________________________________________________________________
    Private Function fGeraReg9999() As Short
        On Error GoTo vErro

        ' TtRegBl9 is not raised here, because fGeraReg9990 already counted this line.
        vrNrSeq += 1
        TtReg9999 += 1

        Reg9999.REG.Value = "9999"
        ' The total is the sum of the three block totals. With TtRegBl0 = 4, TtRegBlK = 120 and
        ' TtRegBl9 = 19, the line is "9999|143".
        Reg9999.QTD_LIN = TtRegBl0 + TtRegBlK + TtRegBl9
        Reg9999x = Reg9999.REG.Value & "|" & Reg9999.QTD_LIN

        With oMan
            .CodEmpresa = CR77LibLogin.HSIS.CodEmpresa
            .ChavePrincipal = "9999"
            .NroSequencia = vrNrSeq
            .ChaveAux1 = "1"
            .ChaveAux2 = "1"
            .ChaveAux3 = "1"
            .ChaveAux4 = "9"
            .RegParte1 = Reg9999x
            .Salva(1)
            If .Retorno <> 0 Then
                fGeraReg9999 = -1
                Exit Function
            End If
        End With

        Exit Function

vErro:
        Dim Retorno As Short

        Retorno = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração MANAD Reg. 9999")
        Select Case Retorno
            Case 4
                'Continua Execução
                Resume
            Case 5
                Resume Next
        End Select

        fGeraReg9999 = -1

        Exit Function

    End Function

    ' Gera o Registro K150 [ IDENTIFICAÇÃO DA RUBRICA POR UNIDADE DE NEGÓCIO ]
    ' _____________________________________________________________________________
    Private Function fGeraRegK150() As Short

        On Error GoTo vErro
        ' Reads the rubrics of CR77Lib.P_EmpRubrica, which can differ from the company set on the
        ' saved rows. The apostrophe doubling keeps the code inside its SQL quotes.
        Sql = "SELECT * FROM RUBRICA " _
            & "WHERE rubCodEmpresa = '" & Replace(CR77Lib.P_EmpRubrica, "'", "''") & "'"
        Sql = Sql & " ORDER BY rubCodigoRubrica"

        dset = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)

        Do While Not dset.EOF
            ' The rubric code is used directly as an index into vtRubGer. A code that is not
            ' numeric or is out of range raises an error that goes to vErro.
            If vtRubGer(dset.Fields("rubCodigoRubrica").Value) = 1 Then
                ' Writes one K150 row for each flagged rubric and each CNPJ from index 1 up to the
                ' upper bound. With 3 flagged rubrics and 2 CNPJs, that gives 6 rows. If the upper
                ' bound is 0, no row is written.
                For WFlag_RegK150 As Short = 1 To VBLibrary.VB6ArrayMethods.UBound6(vtCNPJ, 1)
                    vrNrSeq += 1
                    RegK150.REG.Value = "K150"
                    RegK150.CNPJ.Value = vtCNPJ(WFlag_RegK150)
                    ' The update date is the start date as ddmmyyyy, with each part padded. 1
                    ' March 2005 becomes "01032005".
                    RegK150.DT_ATUALIZ.Value = VBLibrary.VB6Methods.Format6(Day(CDate(txeDataInicio.Text)), "00", 0, 0) & VBLibrary.VB6Methods.Format6(Month(CDate(txeDataInicio.Text)), "00", 0, 0) & VBLibrary.VB6Methods.Format6(Year(CDate(txeDataInicio.Text)), "0000", 0, 0)
                    RegK150.COD_RUBRICA = dset.Fields("rubCodigoRubrica").Value
                    RegK150.DESC_RUBRICA = dset.Fields("rubDenominacao").Value
                    RegK150x = RegK150.REG.Value & "|" & RegK150.CNPJ.Value & "|" & RegK150.DT_ATUALIZ.Value & "|" & RegK150.COD_RUBRICA & "|" & RegK150.DESC_RUBRICA
                    With oMan
                        .CodEmpresa = CR77LibLogin.HSIS.CodEmpresa
                        .ChavePrincipal = "K150"
                        .NroSequencia = vrNrSeq
                        .ChaveAux1 = "1"
                        .ChaveAux2 = "1"
                        .ChaveAux3 = "1"
                        ' ChaveAux4 "3" places these rows in block K, ahead of the block-9 rows
                        ' marked "9" when fGravaTxMANAD sorts.
                        .ChaveAux4 = "3"
                        .RegParte1 = RegK150x
                        .Salva(1)
                        If .Retorno <> 0 Then
                            fGeraRegK150 = -1
                            Exit Function
                        End If
                    End With
                    ' The counters are raised only after a successful save, and they feed the K150
                    ' line of fGeraReg9900 and the block total used by fGeraReg9999.
                    TtRegK150 += 1
                    TtRegBlK += 1
                Next WFlag_RegK150
            End If
            dset.MoveNext()
        Loop

        Exit Function

vErro:
        Dim Retorno As Short

        Retorno = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração MANAD Reg. K150")
        Select Case Retorno
            Case 4
                'Continua Execução
                Resume
            Case 5
                Resume Next
        End Select

        fGeraRegK150 = -1

        Exit Function

    End Function

    ' Gera o Registro K200 [ PLANO DE CONTAS ALTERNATIVO ]
    ' _____________________________________________________________________________
    Private Function fGeraRegK200() As Short

        On Error GoTo vErro

        ' Joins each rubric to its grouping and its accounting grouping by company, group,
        ' subgroup and rubric code, keeping only group vrCodGrupoCtb in plan vrTpPlano. The
        ' account code comes from gcoCodContaEstrutMestra.
        Sql = "SELECT * FROM RUBRICA, GRUPAMENTO_CONTABILIZACAO, GRUPAMENTO_RUBRICA"
        Sql = Sql & " WHERE rubCodEmpresa = '" & Replace(CR77Lib.P_EmpRubrica, "'", "''") & "'"
        Sql = Sql & " AND gcoCodEmpresa = grrCodEmpresa"
        Sql = Sql & " AND grrCodEmpresa = rubCodEmpresa"
        Sql = Sql & " AND gcoCodGrupo = grrCodGrupo"
        Sql = Sql & " AND gcoCodSubGrupo = grrCodSubGrupo"
        Sql = Sql & " AND grrCodigoRubrica  = rubCodigoRubrica"
        ' vrCodGrupoCtb is added without quotes, so it must hold a numeric value.
        Sql = Sql & " AND gcoCodGrupo = " & vrCodGrupoCtb
        Sql = Sql & " AND gcoCodPlanoContas = '" & Replace(vrTpPlano, "'", "''") & "'"
        Sql = Sql & " ORDER BY rubCodigoRubrica"

        dset = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)

        Do While Not dset.EOF
            ' One K200 row is written per joined row of a flagged rubric. A rubric linked to
            ' several subgroups of the group therefore gives several K200 lines.
            If (vtRubGer(dset.Fields("rubCodigoRubrica").Value) = 1) Then
                vrNrSeq += 1
                RegK200.REG.Value = "K200"
                RegK200.DT_ATUALIZ.Value = VBLibrary.VB6Methods.Format6(Day(CDate(txeDataInicio.Text)), "00", 0, 0) & VBLibrary.VB6Methods.Format6(Month(CDate(txeDataInicio.Text)), "00", 0, 0) & VBLibrary.VB6Methods.Format6(Year(CDate(txeDataInicio.Text)), "0000", 0, 0)
                RegK200.COD_RUBRICA = dset.Fields("rubCodigoRubrica").Value
                ' The cost centre is always empty, so the line carries two adjacent bars, as in
                ' "K200|01032005|<rubric>||<account>".
                RegK200.COD_CCUS = ""
                RegK200.COD_CTA = dset.Fields("gcoCodContaEstrutMestra").Value
                RegK200x = RegK200.REG.Value & "|" & RegK200.DT_ATUALIZ.Value & "|" & RegK200.COD_RUBRICA & "|" & RegK200.COD_CCUS & "|" & RegK200.COD_CTA
                With oMan
                    .CodEmpresa = CR77LibLogin.HSIS.CodEmpresa
                    .ChavePrincipal = "K200"
                    .NroSequencia = vrNrSeq
                    .ChaveAux1 = "1"
                    .ChaveAux2 = "1"
                    .ChaveAux3 = "1"
                    .ChaveAux4 = "3"
                    .RegParte1 = RegK200x
                    .Salva(1)
                    If .Retorno <> 0 Then
                        fGeraRegK200 = -1
                        Exit Function
                    End If
                End With
                ' These counters are raised only after a successful save, and they feed the K200
                ' line of fGeraReg9900 and the TtRegBlK total used by fGeraReg9999.
                TtRegK200 += 1
                TtRegBlK += 1
            End If
            dset.MoveNext()
        Loop

        Exit Function

vErro:
        Dim Retorno As Short

        Retorno = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração MANAD Reg. K200")
        Select Case Retorno
            Case 4
                'Continua Execução
                Resume
            Case 5
                Resume Next
        End Select

        fGeraRegK200 = -1

        Exit Function

    End Function
End Class
