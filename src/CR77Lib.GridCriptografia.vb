Option Strict Off
Option Explicit On

Imports ADODB
Partial Module CR77Lib
    ''' <summary>
    ''' Returns True only when the company's eSocial branch has parameter 630 with content other
    ''' than '3' and no S1000 row has yet been exported with a return receipt. If that parameter row
    ''' is missing, the result stays False.
    ''' </summary>
    Function ESO_Valida_Sem_Retorno_S1000() As Boolean
        'Responsavel por verificar se foi enviado o evento s1000 e se não existe recibo de retorno
        Dim sSQL As String = ""
        Dim rs As ADODB.Recordset
        Dim cmd As New ADODB.Command
        Dim bRetorno As Boolean = False
        sSQL = sSQL & " SELECT * FROM PARAMETRO_ESOCIAL_FILIAL WHERE parFilCodEmpresa = ?"
        ' The branch number is appended as a number through Val, so a non-numeric parameter value
        ' becomes 0 and matches branch 0.
        sSQL = sSQL & " AND parFilNroFilial = " & Val(oModObj.CR_f77GetParamEmpESocial(HSIS.CodEmpresa, 1))
        sSQL = sSQL & " AND parFilNroSequencial = 630"
        sSQL = sSQL & " AND parFilconteudoparam <> '3'"
        cmd.ActiveConnection = HSIS.BDConexao
        cmd.CommandText = sSQL
        ' The size is kept at least 1 so an empty company code still gives a valid parameter, and
        ' a Nothing code is sent as an empty string.
        cmd.Parameters.Append(cmd.CreateParameter("parFilCodEmpresa", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, Len(HSIS.CodEmpresa)), If(HSIS.CodEmpresa, "")))
        rs = cmd.Execute()
        If Not rs.EOF Then
            sSQL = ""
            sSQL = sSQL & " SELECT * FROM ESO_S1000_TAB_EMPREGADOR "
            sSQL = sSQL & " WHERE (EXPORTADO = 'S'"
            sSQL = sSQL & " AND NRORECIBO Is Not Null "
            ' For class 1, which the connection routine names ORACLE, only the Is Not Null test is
            ' kept, because Oracle stores an empty string as Null. Both branches close the
            ' parenthesis opened after WHERE.
            If HSIS.BDClasse <> 1 Then
                sSQL = sSQL & " AND NRORECIBO <> '')"
            Else
                sSQL = sSQL & ")"
            End If
            rs.Close()
            rs = HSIS.BDConexao.Execute(sSQL)
            ' Any exported S1000 row that has a receipt means a return was received, so the check
            ' fails.
            If Not rs.EOF Then
                bRetorno = False
            Else
                bRetorno = True
            End If
        End If

        ' When the application path ends in "\PRJ", the result is always False, whatever the
        ' queries found.
        If Right(VisualBasic6_Support.App6.Path, 4) = "\PRJ" Then
            ESO_Valida_Sem_Retorno_S1000 = False
        Else
            If Not rs Is Nothing Then
                rs.Close()
            End If
            rs = Nothing
            ESO_Valida_Sem_Retorno_S1000 = bRetorno
        End If
    End Function

    ''' <summary>
    ''' Selects every cell of the grid, copies it through the clipboard into a new Excel workbook
    ''' formatted as text, shows Excel and saves the workbook in the temporary directory. Any error,
    ''' including Excel not being available, only shows the message that Excel is required.
    ''' </summary>
    Public Sub GridToXcell(ByRef pNomeGrid As Object, Optional ByVal pNomeArquivo As String = "")
        Dim oXcel As Object = Nothing
        Dim oXcelLivro As Object = Nothing
        Dim oGrd As VBLibrary.VB6MSFlexGrid
        Dim lCol As Integer
        Dim lLin As Integer
        Dim sCaminho As String = ""
        On Error GoTo Falha_Excel
        oGrd = New VBLibrary.VB6MSFlexGrid
        ' pNomeGrid must be a VB6MSFlexGrid. The instance created on the line above is replaced by
        ' it.
        oGrd = pNomeGrid
        oXcel = VBLibrary.VB6Methods.CreateObject6("Excel.Application", "")
        oXcelLivro = oXcel.Workbooks.Add
        Windows.Forms.Clipboard.Clear()
        With oGrd
            lCol = .Cols
            lLin = .Rows
            ' The selection runs from cell 0,0 to the last row and column, so the copied text
            ' includes the fixed row and column.
            .Col = 0
            .Row = 0
            .ColSel = .Cols - 1
            .RowSel = .Rows - 1
            Windows.Forms.Clipboard.SetText(oGrd.DataGridView.GetClipboardContent().GetText)
        End With
        With oXcel.ActiveWorkbook.ActiveSheet
            .Range("A1", .Cells(lLin, lCol)).Select()
            ' The target range is set to text before pasting, so values such as codes with leading
            ' zeros keep their exact form.
            .Range("A1", .Cells(lLin, lCol)).NumberFormat = "@"
            .Range("A1").Select()
            .Paste()
            .Range("A1", .Cells(lLin, lCol)).Columns.AutoFit()
            .Range("A1").Select()
        End With
        oXcel.Visible = True
        ' Moves the grid selection off the full range that was selected for copying.
        oGrd.RowSel = 1
        oGrd.Col = 1
        ' Turns off Excel's error markers, which would otherwise flag cells such as numbers stored
        ' as text in the pasted range.
        With oXcel.ErrorCheckingOptions
            .BackgroundChecking = False
            .EvaluateToError = False
            .TextDate = False
            .NumberAsText = False
            .InconsistentFormula = False
            .OmittedCells = False
            .UnlockedFormulaCells = False
            .ListDataValidation = False
            .EmptyCellReferences = False
        End With
        sCaminho = ""
        sCaminho = sCaminho & HSIS.DiretorioTemp
        If pNomeArquivo <> "" Then
            sCaminho = sCaminho & pNomeArquivo & "_"
        End If
        ' The station number is left-padded to four digits, so station 7 appears as 0007.
        sCaminho = sCaminho & HSIS.CodEmpresa & "_" & Right("0000" & HSIS.NroEstacao, 4) & "_"
        ' The time part takes characters 1-2, 4-5 and 7-8 of TimeOfDay, which assumes an hh:mm:ss
        ' text form. For example, 14:05:09 gives 140509.
        sCaminho = sCaminho & VBLibrary.VB6Methods.Format6(Today, "yyyymmdd", 0, 0) & "_" & Left(TimeOfDay, 2) & Mid(TimeOfDay, 4, 2) & Right(TimeOfDay, 2) & ".xlsx"
        oXcelLivro.SaveAs(sCaminho)
Saida:
        Exit Sub
Falha_Excel:
        VBLibrary.VB6Methods.MsgBox6("ATENÇÃO - Para essa funcionalidade é obrigatória a instalação do Excel!", MsgBoxStyle.OkOnly, Nothing)
        Resume Saida
        Resume
    End Sub
    ''' <summary>
    ''' Returns True when a worker with this CPF was exported and has a return receipt. The CPF is
    ''' passed as a command parameter, not as part of the SQL text.
    ''' </summary>
    Public Function CR_f77VerificaCadeSocial(ByVal pCPF As String) As Boolean
        Dim sSQL As String = ""
        Dim rs As ADODB.Recordset
        Dim cmd As New ADODB.Command
        CR_f77VerificaCadeSocial = False
        sSQL = sSQL & " SELECT ESO_CAD_TRABALHADOR.cpfTrab FROM ESO_CAD_TRABALHADOR"
        sSQL = sSQL & " WHERE ESO_CAD_TRABALHADOR.cpfTrab = ?"
        sSQL = sSQL & " AND ESO_CAD_TRABALHADOR.Exportado = 'S'"
        sSQL = sSQL & " AND ESO_CAD_TRABALHADOR.nrReciboRetorno Is not Null"
        ' As in the S1000 check, the empty-string test is added only for classes other than 1.
        If HSIS.BDClasse <> 1 Then
            sSQL = sSQL & " AND ESO_CAD_TRABALHADOR.nrReciboRetorno <> ''"
        End If
        cmd.ActiveConnection = HSIS.BDConexao
        cmd.CommandText = sSQL
        cmd.Parameters.Append(cmd.CreateParameter("cpfTrab", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, Len(pCPF)), If(pCPF, "")))
        rs = cmd.Execute()
        If Not rs.EOF Then
            CR_f77VerificaCadeSocial = True
        Else
            CR_f77VerificaCadeSocial = False
        End If
        rs.Close()
        rs = Nothing

    End Function
    ''' <summary>
    ''' Lowercases the input and replaces each character by the fixed table below. Characters that
    ''' are not in the table, such as "w" or "-", are copied unchanged. For example, "Ab 1" gives
    ''' "qr#g". A space and a literal "#" both produce "#".
    ''' </summary>
    Public Function fCriptografar(ByVal plString As String) As String
        Dim llIndex As Integer
        Dim lTmp As String
        fCriptografar = ""
        For llIndex = 1 To VBLibrary.VB6Methods.Len6(plString)
            lTmp = Mid(LCase(plString), llIndex, 1)
            Select Case lTmp
                Case "a" : fCriptografar = fCriptografar & "q"
                Case "b" : fCriptografar = fCriptografar & "r"
                Case "c" : fCriptografar = fCriptografar & "s"
                Case "d" : fCriptografar = fCriptografar & "t"
                Case "e" : fCriptografar = fCriptografar & "u"
                Case "f" : fCriptografar = fCriptografar & "v"
                Case "g" : fCriptografar = fCriptografar & "x"
                Case "h" : fCriptografar = fCriptografar & "y"
                Case "i" : fCriptografar = fCriptografar & "z"
                Case "j" : fCriptografar = fCriptografar & "0"
                Case "k" : fCriptografar = fCriptografar & "1"
                Case "l" : fCriptografar = fCriptografar & "2"
                Case "m" : fCriptografar = fCriptografar & "3"
                Case "n" : fCriptografar = fCriptografar & "4"
                Case "o" : fCriptografar = fCriptografar & "5"
                Case "p" : fCriptografar = fCriptografar & "6"
                Case "q" : fCriptografar = fCriptografar & "7"
                Case "r" : fCriptografar = fCriptografar & "8"
                Case "s" : fCriptografar = fCriptografar & "9"
                Case "t" : fCriptografar = fCriptografar & "@"
                Case "u" : fCriptografar = fCriptografar & "a"
                Case "v" : fCriptografar = fCriptografar & "b"
                Case "x" : fCriptografar = fCriptografar & "c"
                Case "y" : fCriptografar = fCriptografar & "d"
                Case "z" : fCriptografar = fCriptografar & "e"
                Case "0" : fCriptografar = fCriptografar & "f"
                Case "1" : fCriptografar = fCriptografar & "g"
                Case "2" : fCriptografar = fCriptografar & "h"
                Case "3" : fCriptografar = fCriptografar & "i"
                Case "4" : fCriptografar = fCriptografar & "j"
                Case "5" : fCriptografar = fCriptografar & "k"
                Case "6" : fCriptografar = fCriptografar & "l"
                Case "7" : fCriptografar = fCriptografar & "m"
                Case "8" : fCriptografar = fCriptografar & "n"
                Case "9" : fCriptografar = fCriptografar & "o"
                Case " " : fCriptografar = fCriptografar & "#"
                Case ":" : fCriptografar = fCriptografar & "?"
                Case "." : fCriptografar = fCriptografar & "!"
                Case "/" : fCriptografar = fCriptografar & "$"
                ' Uses the lowercased character, so letters come out in lowercase even when they
                ' are not in the table.
                Case Else
                    fCriptografar = fCriptografar & Mid(LCase(plString), llIndex, 1)
            End Select
        Next
    End Function
End Module
