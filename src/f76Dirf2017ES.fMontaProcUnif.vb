' Finds the company that does unified headquarters processing and loads the branch layout of every
' company tied to it. It reads company parameter 30 of the logged-in company to get sCodEmpUnif.
' It then gathers all companies whose parameter 30 names that same company into tbEmpUnif. Finally
' it reads branch parameter 39 for those companies into the parallel arrays tbEmp, tbFil and
' tbFilUni. The function returns 0 when every step succeeds and -1 after showing a critical
' message otherwise.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports VBLibrary
Partial Friend Class f76Dirf2017ES
	Inherits VB6Form
	

    ''' <summary>
    ''' Returns 0 on success and -1 on any validation failure or unrecovered error; callers should
    ''' test for -1 before using the arrays it fills.
    ''' </summary>
    Private Function fMontaProcUnif() As Short
        Dim sSql As String = ""
        Dim iRetorno As Short

        ' i counts rows in both collection loops and is reset to 0 before the second one, so each
        ' array is filled from index 1 and index 0 is left unused.
        Dim i, iNumReg As Short
        Dim sNomEmpresa, sNomFilial As String

        sNomEmpresa = ""
        sNomFilial = ""

        ' Any runtime error jumps to ROT_ERR, where the shared error routine chooses to retry,
        ' skip or abort.
        On Error GoTo ROT_ERR

        'Parâmentro de Empresa 30 para processamento em sede.

        sSql = "SELECT * FROM PARAMETRO_EMPRESA WHERE parEmpCodEmpresa = '" & Replace(CR77LibLogin.HSIS.CodEmpresa, "'", "''") & "'"
        sSql = sSql & " AND parEmpNroSequencial = 30"
        sSql = sSql & " ORDER BY parEmpCodEmpresa ASC"

        Dim rsRegistro As Recordset = CR77LibLogin.HSIS.BDConexao.Execute(sSql)

        'Verificando a existência dos parâmetros da empresa 30.
        If Not rsRegistro.EOF Then
            ' A null value and a blank value are both reported as a missing parameter, through
            ' separate branches with the same message.
            If Not IsDBNull(rsRegistro.Fields("parEmpConteudoParam").Value) Then
                If Trim(rsRegistro.Fields("parEmpConteudoParam").Value) <> "" Then

                    'Empresa responsável pelo processamento em sede.
                    sCodEmpUnif = Trim(rsRegistro.Fields("parEmpConteudoParam").Value)

                    ' An empty name means the company code stored in the parameter does not exist,
                    ' so processing stops before any arrays are touched.
                    sNomEmpresa = CR77Lib.oModObj.CR_fBuscaEmpNome(sCodEmpUnif)
                    If Trim(sNomEmpresa) = "" Then
                        MsgBox6("Empresa indicada pelo Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
                        fMontaProcUnif = -1
                        GoTo ROT_FIM
                    End If
                Else
                    'Empresa responsável pelo processamento em sede.
                    MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
                    fMontaProcUnif = -1
                    GoTo ROT_FIM

                End If
            Else
                'Empresa responsável pelo processamento em sede.
                MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
                fMontaProcUnif = -1
                GoTo ROT_FIM
            End If
        Else
            'Empresa responsável pelo processamento em sede.
            MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
            fMontaProcUnif = -1
            GoTo ROT_FIM
        End If

        'Parâmentro de Empresa 30 para processamento em sede.

        'Parmetro de filial 39 onde indica se a tributação de IR é centralizada na filial 1 (matriz)
        'L = Filial 1 é responsável pelo imposto da empresa;
        'F = Filial 1 trata rendimentos e impostos da empresa; 
        'Filiais indicadas pelo Parâmentro de Filial 39 - Tratamento unificado para Empresa e Filias
        sSql = "SELECT * FROM PARAMETRO_EMPRESA WHERE parEmpNroSequencial = 30"
        ' This query has no company filter, so it matches every company whose parameter 30 points
        ' to the unified company, forming the group handled together.
        sSql = sSql & " AND parEmpConteudoParam='" & Replace(sCodEmpUnif, "'", "''") & "'"
        ' The earlier recordset is closed before the variable is reused for the next query.
        rsRegistro.Close()
        rsRegistro = Nothing
        rsRegistro = CR77LibLogin.HSIS.BDConexao.Execute(sSql)

        'Verificando Empresas para processamento unificado
        i = 0
        While Not rsRegistro.EOF

            i = i + 1
            ' ReDim Preserve grows the array by one slot per row and keeps the codes already
            ' stored.
            ReDim Preserve tbEmpUnif(i)
            tbEmpUnif(i) = rsRegistro.Fields("parEmpCodEmpresa").Value

            rsRegistro.MoveNext()

        End While

        ' If no rows matched, the group is empty and the function returns -1 without querying
        ' branch parameters.
        If i = 0 Then
            MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
            fMontaProcUnif = -1
        Else

            sSql = "SELECT * FROM PARAMETRO_FILIAL WHERE"

            ' The first company opens a parenthesised condition and each later one adds OR; for
            ' example, codes A and B give "(parFilCodEmpresa = 'A' OR parFilCodEmpresa = 'B') AND
            ' parFilNroSequencial = 39".
            For iNumReg = 1 To UBound6(tbEmpUnif, 1)
                If iNumReg = 1 Then
                    sSql = sSql & " (parFilCodEmpresa = '" & Replace(tbEmpUnif(iNumReg), "'", "''") & "'"
                Else
                    sSql = sSql & " OR parFilCodEmpresa = '" & Replace(tbEmpUnif(iNumReg), "'", "''") & "'"
                End If
            Next
            ' The closing parenthesis keeps the OR chain apart from the AND on the sequence
            ' number.
            sSql = sSql & ")"

            sSql = sSql & " AND parFilNroSequencial = 39"
            sSql = sSql & " ORDER BY parFilCodEmpresa, parFilNroFilial ASC"

            rsRegistro.Close()
            rsRegistro = Nothing
            rsRegistro = CR77LibLogin.HSIS.BDConexao.Execute(sSql)

            'Verificando a existencia do parâmetro da filial
            If Not rsRegistro.EOF Then

                i = 0
                While Not rsRegistro.EOF
                    ' Every branch row must carry a non-blank value; a single empty one aborts the
                    ' whole run and names the company and branch in the message title.
                    If Not IsDBNull(rsRegistro.Fields("parFilConteudoParam").Value) Then
                        If Trim(rsRegistro.Fields("parFilConteudoParam").Value) <> "" Then
                            ' The branch that parameter 39 names belongs to the unified company.
                            CR77Lib.oModObj.CR_CodEmpresa = sCodEmpUnif
                            sNomFilial = CR77Lib.oModObj.CR_fGetNomeFilial(rsRegistro.Fields("parFilConteudoParam").Value)
                            If Trim(sNomFilial) = "" Then
                                MsgBox6("Filial indicada pelo Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica ('" & rsRegistro.Fields("parFilCodEmpresa").Value & "'-" & rsRegistro.Fields("parFilNroFilial").Value & ")")
                                fMontaProcUnif = -1
                                GoTo ROT_FIM
                            End If
                            ' The three arrays share index i, so tbEmp(i), tbFil(i) and
                            ' tbFilUni(i) describe the same branch row, ordered by company and
                            ' then by branch number.
                            i = i + 1
                            ReDim Preserve tbEmp(i)
                            ReDim Preserve tbFil(i)
                            ReDim Preserve tbFilUni(i)
                            tbEmp(i) = rsRegistro.Fields("parFilCodEmpresa").Value
                            tbFil(i) = rsRegistro.Fields("parFilNroFilial").Value
                            tbFilUni(i) = rsRegistro.Fields("parFilConteudoParam").Value
                        Else
                            'Existe empresa sem Parâmentro 39 de Filial
                            MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica ('" & rsRegistro.Fields("parFilCodEmpresa").Value & "'-" & rsRegistro.Fields("parFilNroFilial").Value & ")")
                            fMontaProcUnif = -1
                            GoTo ROT_FIM
                        End If
                    Else
                        'Existe empresa sem Parâmentro 39 de Filial
                        MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica ('" & rsRegistro.Fields("parFilCodEmpresa").Value & "'-" & rsRegistro.Fields("parFilNroFilial").Value & ")")
                        fMontaProcUnif = -1
                        GoTo ROT_FIM
                    End If

                    rsRegistro.MoveNext()

                End While

            Else
                'Não existe Parâmentro de Filial
                MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica")
                fMontaProcUnif = -1
                GoTo ROT_FIM
            End If

            ' Success is set only once all parameter-39 rows have passed validation.
            fMontaProcUnif = 0
        End If

ROT_FIM:
        ' Cleanup runs on both success and failure paths, so the recordset is closed here if it is
        ' still assigned.
        If Not rsRegistro Is Nothing Then
            rsRegistro.Close()
        End If
        rsRegistro = Nothing
        sSql = ""
        Exit Function

ROT_ERR:

        ' CR_TrataErros receives the error number and text and returns a code that picks the
        ' recovery path.
        iRetorno = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "MontaProcUnificado")
        Select Case iRetorno
            Case 4
                ' Code 4 runs the failing statement again.
                Resume
            Case 5
                ' Code 5 skips the failing statement and continues with the next one.
                Resume Next
        End Select

        ' Any other code marks the run as failed and goes to the shared cleanup.
        fMontaProcUnif = -1
        Resume ROT_FIM

    End Function


End Class
