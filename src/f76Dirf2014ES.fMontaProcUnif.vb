' Checks the unified-company setup for the logged-in company and fills form-level arrays for later
' summing. Company parameter 30 of the current company gives the unified company code, which is
' kept in sCodEmpUnif and must resolve to a company name. Every company whose parameter 30 holds
' that same code goes into tbEmpUnif. Branch parameter 39 of those companies is then read, and
' each target branch is checked under the unified company and stored in the parallel arrays tbEmp,
' tbFil and tbFilUni. Any missing or blank parameter shows a critical message and returns -1.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports VBLibrary
Partial Friend Class f76Dirf2014ES
	Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' Returns 0 only when all four arrays are built and -1 otherwise. Arrays may be partly filled
    ''' after a failure, so callers should check the result first.
    ''' </summary>
    Private Function fMontaProcUnif() As Short


        Dim sSQL As String
        Dim vNomeEmpUnif As String
        Dim vNomeFilUnif As String

        ' Serves as both row counter and array index, so every array is filled from index 1 and
        ' element 0 is left at its default.
        Dim lNumReg As Short
        Dim iCont As Short
        Dim iCodErro2 As Short
        Dim rsTmp As ADODB.Recordset

        On Error GoTo Trata_Erro

        sSQL = ""

        '========================================================================================
        '== Segundo passo eh verificar se o parâmentro de empresa unificada esta cadastrado    ==
        '========================================================================================
        sSQL = "SELECT * FROM PARAMETRO_EMPRESA WHERE parEmpCodEmpresa = " & "'" & Replace(CR77LibLogin.HSIS.CodEmpresa, "'", "''") & "'"
        'E parametro de empresa 30
        sSQL = sSQL & " AND parEmpNroSequencial = 30"
        sSQL = sSQL & " ORDER BY parEmpCodEmpresa ASC"

        ' A recordset that is at EOF right after Execute means the current company has no
        ' parameter 30 row.
        rsTmp = CR77LibLogin.HSIS.BDConexao.Execute(sSQL)

        If rsTmp.EOF Then
            MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical + MsgBoxStyle.OKOnly, "Crítica")
            fMontaProcUnif = -1
            GoTo CleanUp
        Else
            ' A missing row, a Null value and a blank value all lead to the same message and the
            ' same -1 result.
            If Not IsDBNull(rsTmp.Fields("parEmpConteudoParam").Value) Then
                If Trim(rsTmp.Fields("parEmpConteudoParam").Value) <> "" Then
                    ' Trimmed here so the equality match in the next query and the branch lookup
                    ' in step four use the same code.
                    sCodEmpUnif = Trim(rsTmp.Fields("parEmpConteudoParam").Value)
                    'Verifica se a empresa indicada pelo parametro 30 existe
                    vNomeEmpUnif = CR77Lib.oModObj.CR_fBuscaEmpNome(sCodEmpUnif)
                    If Trim(vNomeEmpUnif) = "" Then
                        MsgBox6("Empresa indicada pelo Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical + MsgBoxStyle.OKOnly, "Crítica")
                        fMontaProcUnif = -1
                        GoTo CleanUp
                    End If
                Else
                    MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical + MsgBoxStyle.OKOnly, "Crítica")
                    fMontaProcUnif = -1
                    GoTo CleanUp
                End If
            Else
                MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical + MsgBoxStyle.OKOnly, "Crítica")
                fMontaProcUnif = -1
                GoTo CleanUp
            End If
        End If

        '========================================================================================
        '== Terceiro passo eh mapear todas as empresas que sera caso exista parametro unificada==
        '========================================================================================

        sSQL = "SELECT * FROM PARAMETRO_EMPRESA WHERE parEmpNroSequencial = 30"
        ' The current company's own row matches this filter, so the list normally includes it. The
        ' zero-row check below still guards the empty case.
        sSQL = sSQL & " AND parEmpConteudoParam='" & Replace(sCodEmpUnif, "'", "''") & "'"

        ' The recordset is closed before the variable is reused, so the previous query's recordset
        ' is not left open.
        rsTmp.Close()
        rsTmp = Nothing
        rsTmp = CR77LibLogin.HSIS.BDConexao.Execute(sSQL)

        lNumReg = 0
        Do While Not rsTmp.EOF
            lNumReg = lNumReg + 1
            ' The array grows by one for each row. For example, companies A, B and C give
            ' tbEmpUnif(1) to tbEmpUnif(3), and UBound returns 3 for the loop below.
            ReDim Preserve tbEmpUnif(lNumReg)
            tbEmpUnif(lNumReg) = rsTmp.Fields("parEmpCodEmpresa").Value
            rsTmp.MoveNext()
        Loop

        If lNumReg = 0 Then
            MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical + MsgBoxStyle.OKOnly, "Crítica")
            fMontaProcUnif = -1
            GoTo CleanUp

        End If

        '========================================================================================
        '== Quarto passo eh mapear todas filiais da empresa unificada para fazer a soma        ==
        '========================================================================================

        sSQL = "SELECT * FROM PARAMETRO_FILIAL WHERE"

        ' The first company opens a parenthesis and later ones add OR. For A and B this builds
        ' "(parFilCodEmpresa = 'A' OR parFilCodEmpresa = 'B')".
        For iCont = 1 To UBound(tbEmpUnif)
            If iCont = 1 Then
                sSQL = sSQL & " (parFilCodEmpresa = " & "'" & Replace(tbEmpUnif(iCont), "'", "''") & "'"
            Else
                sSQL = sSQL & " OR parFilCodEmpresa = " & "'" & Replace(tbEmpUnif(iCont), "'", "''") & "'"
            End If
        Next
        ' Without this parenthesis the later AND on sequence 39 would bind only to the last
        ' company in the list.
        sSQL = sSQL & ")"

        'E parametro de filial 39
        sSQL = sSQL & " AND parFilNroSequencial = 39"
        'order by para ajudar no momento da impressao do relatorio
        ' " Obs. se uma empresa nao estiver na lista, ao obrigar a ordem por empresa
        '   na hora do executar o relatorio, dira que a filial 04 da empresa 1 nao existe e sim
        '   da proxima empresa. para evitar esse erro, eh melhor dar um listagem parcial das empresas
        sSQL = sSQL & " ORDER BY parFilCodEmpresa, parFilNroFilial ASC"

        rsTmp.Close()
        rsTmp = Nothing
        rsTmp = CR77LibLogin.HSIS.BDConexao.Execute(sSQL)

        If Not rsTmp.EOF Then
            ' The count restarts because lNumReg now indexes the branch arrays instead of
            ' tbEmpUnif.
            lNumReg = 0
            Do While Not rsTmp.EOF

                If Not IsDBNull(rsTmp.Fields("parFilConteudoParam").Value) Then

                    If Trim(rsTmp.Fields("parFilConteudoParam").Value) <> "" Then
                        'Verifica se a empresa indicada pelo parametro 39 existe
                        CR77Lib.oModObj.CR_CodEmpresa = sCodEmpUnif
                        vNomeFilUnif = CR77Lib.oModObj.CR_fGetNomeFilial(rsTmp.Fields("parFilConteudoParam").Value)
                        If Trim(vNomeFilUnif) = "" Then
                            MsgBox6("Filial indicada pelo Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical + MsgBoxStyle.OKOnly, "Crítica ('" & rsTmp.Fields("parFilCodEmpresa").Value & "'-" & rsTmp.Fields("parFilNroFilial").Value & ")")
                            fMontaProcUnif = -1
                            GoTo CleanUp
                        End If
                        lNumReg = lNumReg + 1
                        ' The three arrays stay parallel. Row n holds the source company, its
                        ' branch number and the unified branch that the branch maps to.
                        ReDim Preserve tbEmp(lNumReg)
                        ReDim Preserve tbFil(lNumReg)
                        ReDim Preserve tbFilUni(lNumReg)

                        tbEmp(lNumReg) = rsTmp.Fields("parFilCodEmpresa").Value
                        tbFil(lNumReg) = rsTmp.Fields("parFilNroFilial").Value
                        tbFilUni(lNumReg) = rsTmp.Fields("parFilConteudoParam").Value
                    Else
                        ' One blank row stops the whole build, even after earlier rows were
                        ' stored.
                        MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical + MsgBoxStyle.OKOnly, "Crítica ('" & rsTmp.Fields("parFilCodEmpresa").Value & "'-" & rsTmp.Fields("parFilNroFilial").Value & ")")
                        fMontaProcUnif = -1
                        GoTo CleanUp
                    End If
                Else
                    MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical + MsgBoxStyle.OKOnly, "Crítica ('" & rsTmp.Fields("parFilCodEmpresa").Value & "'-" & rsTmp.Fields("parFilNroFilial").Value & ")")
                    fMontaProcUnif = -1
                    GoTo CleanUp
                End If

                rsTmp.MoveNext()
            Loop
        Else
            MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical + MsgBoxStyle.OKOnly, "Crítica")
            fMontaProcUnif = -1
            GoTo CleanUp
        End If

        ' Reached only when every row of parameter 39 has passed its checks.
        fMontaProcUnif = 0

CleanUp:
        ' The recordset is Nothing here if the error came before a query returned.
        If (Not rsTmp Is Nothing) Then
            rsTmp.Close()
        End If
        rsTmp = Nothing
        sSQL = ""
        Exit Function

        '=================================================================================
        '== Trata erro...                                                               ==
        '=================================================================================
Trata_Erro:
        ' The shared handler's result picks the action. Code 4 retries the failing statement, code
        ' 5 continues after it, and any other code falls through to return -1.
        iCodErro2 = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "MontaProcUnificado")
        Select Case iCodErro2
            Case 4
                Resume
                'Caso o incio do sistema forçe a saída pela opção cancela do tratamento de erro
            Case 5
                Resume Next

        End Select

        fMontaProcUnif = -1

        ' Resuming at CleanUp clears the error state and lets the recordset be closed.
        Resume CleanUp

    End Function
End Class
