' Builds the unified-processing mapping for the logged-in company. It reads company parameter 30
' to find the unified company, collects every company whose parameter 30 names that company, then
' reads branch parameter 39 of those companies to pair each source branch with a unified branch.
' Results go into class-level state: sCodEmpUnif, tbEmpUnif and the parallel arrays tbEmp, tbFil
' and tbFilUni. fMontaProcUnif returns 0 on success, or -1 after a message, and runs each query
' through fExecutaParam with positional parameters.
Imports VBLibrary.VB6Methods

Partial Friend Class f76Dirf2016ES
    Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' tbEmpUnif, tbEmp, tbFil and tbFilUni are filled from index 1 upward, so index 0 is unused. A
    ''' failure part-way leaves the rows already added in place.
    ''' </summary>
    Private Function fMontaProcUnif() As Short
        Dim SQL As String = ""
        Dim rs As ADODB.Recordset
        Dim wCnt As Short
        Dim i As Short
        Dim tbParam() As String

        On Error GoTo Trata_Erro


        ' A missing row, a null value and a blank value all end the same way: a message and -1.
        SQL = "SELECT * FROM PARAMETRO_EMPRESA WHERE parEmpCodEmpresa = ?"
        SQL = SQL & " AND parEmpNroSequencial = 30"
        SQL = SQL & " ORDER BY parEmpCodEmpresa ASC"

        rs = fExecutaParam(SQL, CR77LibLogin.HSIS.CodEmpresa)

        If rs.EOF = False Then
            If IsDBNull(rs.Fields("parEmpConteudoParam").Value) = False Then
                If Trim(rs.Fields("parEmpConteudoParam").Value) <> "" Then

                    sCodEmpUnif = Trim(rs.Fields("parEmpConteudoParam").Value)

                    Dim sNome As String
                    sNome = CR77Lib.oModObj.CR_fBuscaEmpNome(sCodEmpUnif)
                    If Trim(sNome) = "" Then
                        MsgBox6("Empresa indicada pelo Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Crítica")
                        fMontaProcUnif = -1
                        GoTo Sair
                    End If

                Else
                    MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Crítica")
                    fMontaProcUnif = -1
                    GoTo Sair
                End If
            Else
                MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Crítica")
                fMontaProcUnif = -1
                GoTo Sair
            End If
        Else
            MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Crítica")
            fMontaProcUnif = -1
            GoTo Sair
        End If


        ' Lists every company grouped under the unified company. With no ORDER BY, the order of
        ' tbEmpUnif follows the database.
        SQL = "SELECT * FROM PARAMETRO_EMPRESA WHERE parEmpNroSequencial = 30"
        SQL = SQL & " AND parEmpConteudoParam = ?"

        rs.Close()
        rs = Nothing
        rs = fExecutaParam(SQL, sCodEmpUnif)
        wCnt = 0
        Do Until rs.EOF
            wCnt = wCnt + 1
            ReDim Preserve tbEmpUnif(wCnt)
            tbEmpUnif(wCnt) = rs.Fields("parEmpCodEmpresa").Value
            rs.MoveNext()
        Loop

        If wCnt = 0 Then
            MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Crítica")
            fMontaProcUnif = -1
            GoTo Sair
        End If

        SQL = "SELECT * FROM PARAMETRO_FILIAL WHERE"

        ' tbParam is zero-based while tbEmpUnif starts at 1, so tbEmpUnif(i) lands in tbParam(i -
        ' 1). For companies "01" and "03" the clause becomes (parFilCodEmpresa = ? OR
        ' parFilCodEmpresa = ?) with tbParam = {"01","03"}, one placeholder per value in the same
        ' order.
        ReDim tbParam(UBound(tbEmpUnif) - 1)
        For i = 1 To UBound(tbEmpUnif)
            If i = 1 Then
                SQL = SQL & " (parFilCodEmpresa = ?"
            Else
                SQL = SQL & " OR parFilCodEmpresa = ?"
            End If
            tbParam(i - 1) = tbEmpUnif(i)
        Next i

        ' The parentheses keep the OR list together; AND binds tighter than OR and would otherwise
        ' apply the sequence-39 filter only to the last company.
        SQL = SQL & ")"
        SQL = SQL & " AND parFilNroSequencial = 39"
        SQL = SQL & " ORDER BY parFilCodEmpresa, parFilNroFilial ASC"

        rs.Close()
        rs = Nothing
        rs = fExecutaParam(SQL, tbParam)

        ' Each branch row must carry a non-blank parameter 39 that names an existing branch. The
        ' first row that fails stops the whole build.
        If rs.EOF = False Then
            wCnt = 0

            Do Until rs.EOF

                If IsDBNull(rs.Fields("parFilConteudoParam").Value) = False Then
                    If Trim(rs.Fields("parFilConteudoParam").Value) <> "" Then
                        ' The branch that parameter 39 names belongs to the unified company.
                        CR77Lib.oModObj.CR_CodEmpresa = sCodEmpUnif
                        Dim sNomeFil As String = CR77Lib.oModObj.CR_fGetNomeFilial(rs.Fields("parFilConteudoParam").Value)
                        If Trim(sNomeFil) = "" Then
                            MsgBox6("Filial indicada pelo Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Crítica" & " (" & "'" & rs.Fields("parFilCodEmpresa").Value & "'" & "-" & rs.Fields("parFilNroFilial").Value & ")")
                            fMontaProcUnif = -1
                            GoTo Sair
                        Else
                            ' The same index across tbEmp, tbFil and tbFilUni describes one row:
                            ' source company, source branch and unified branch.
                            wCnt = wCnt + 1
                            ReDim Preserve tbEmp(wCnt)
                            ReDim Preserve tbFil(wCnt)
                            ReDim Preserve tbFilUni(wCnt)
                            tbEmp(wCnt) = rs.Fields("parFilCodEmpresa").Value
                            tbFil(wCnt) = rs.Fields("parFilNroFilial").Value
                            tbFilUni(wCnt) = rs.Fields("parFilConteudoParam").Value
                        End If
                    Else
                        MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Crítica" & " (" & "'" & rs.Fields("parFilCodEmpresa").Value & "'" & "-" & rs.Fields("parFilNroFilial").Value & ")")
                        fMontaProcUnif = -1
                        GoTo Sair
                    End If
                Else
                    MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Crítica" & " (" & "'" & rs.Fields("parFilCodEmpresa").Value & "'" & "-" & rs.Fields("parFilNroFilial").Value & ")")
                    fMontaProcUnif = -1
                    GoTo Sair
                End If

                rs.MoveNext()
            Loop
        Else
            MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Crítica")
            fMontaProcUnif = -1
            GoTo Sair
        End If

        fMontaProcUnif = 0

Sair:
        ' rs is Nothing when the error arrives before a query returns.
        If rs Is Nothing = False Then
            rs.Close()
        End If
        rs = Nothing
        SQL = ""
        Exit Function


Trata_Erro:
        ' The handler's return code picks the path: 4 retries the failing statement, 5 skips it,
        ' and anything else returns -1 through Sair so the recordset is still closed.
        Select Case CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "MontaProcUnificado")
            Case 4 : Resume
            Case 5 : Resume Next
        End Select
        fMontaProcUnif = -1
        Resume Sair

    End Function

    ''' <summary>
    ''' Binds each value, in order, to the ? placeholders of sSQL as a varchar input of up to 255
    ''' characters on the login connection. Passing a String array such as tbParam fills the
    ''' ParamArray directly.
    ''' </summary>
    Private Function fExecutaParam(ByVal sSQL As String, ByVal ParamArray vValores() As String) As ADODB.Recordset
        Dim cmd As New ADODB.Command
        Dim v As Short

        cmd.ActiveConnection = CR77LibLogin.HSIS.BDConexao
        cmd.CommandText = sSQL
        For v = 0 To UBound(vValores)
            ' Appending "" turns a Nothing element into an empty string.
            cmd.Parameters.Append(cmd.CreateParameter("", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 255, vValores(v) & ""))
        Next v
        fExecutaParam = cmd.Execute()
    End Function

End Class
