' Works out which company the logged-in company is unified into, and which branch of that company
' each of its branches maps to. Company parameter 30 of the logged-in company gives the unified
' company code, held in sCodEmpUnif. Every company whose parameter 30 holds that code is collected
' into tbEmpUnif. Branch parameter 39 of those companies then fills the parallel arrays tbEmp,
' tbFil and tbFilUni, and each mapped branch is checked against the unified company. Any missing
' or unknown parameter shows a critical message and makes the function return -1; success returns
' 0.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Reflection
Imports VBLibrary

Partial Friend Class f76Dirf2015ES
    Inherits VB6Form


    ''' <summary>
    ''' Returns 0 when all mappings were built, or -1 after a message or an unhandled error; every
    ''' exit passes through the cleanup label.
    ''' </summary>
    Private Function fMontaProcUnif() As Short
        Dim sSql As String = ""
        Dim tb As ADODB.Recordset
        Dim i, t As Short
        Dim sNomEmp As String = ""
        Dim sNomFilUnif As String = ""

        On Error GoTo Erro_fMontaProcUnif

        ' Looks up parameter 30 for the logged-in company; single quotes in the code are doubled
        ' so the value stays inside the SQL literal.
        sSql = "SELECT * FROM PARAMETRO_EMPRESA WHERE " & "parEmpCodEmpresa = '" & Replace(CR77LibLogin.HSIS.CodEmpresa, "'", "''") & "'"
        sSql = sSql & " AND parEmpNroSequencial = 30"
        sSql = sSql & " ORDER BY parEmpCodEmpresa ASC"

        tb = CR77LibLogin.HSIS.BDConexao.Execute(sSql, Missing.Value, 0)

        ' There are four failure cases here: no row, a null value, a blank value, or a code whose
        ' company name lookup comes back empty. Each shows a message and returns -1.
        If Not tb.EOF Then
            If Not IsDBNull(tb.Fields("parEmpConteudoParam").Value) Then
                If Trim(CType(tb.Fields("parEmpConteudoParam").Value, String)) <> "" Then
                    sCodEmpUnif = Trim(CType(tb.Fields("parEmpConteudoParam").Value, String))
                    sNomEmp = oModObj.CR_fBuscaEmpNome(sCodEmpUnif)
                    If Trim(sNomEmp) = "" Then
                        VB6Methods.MsgBox6("Empresa indicada pelo Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
                        fMontaProcUnif = -1
                        GoTo Final_fMontaProcUnif
                    End If
                Else
                    VB6Methods.MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
                    fMontaProcUnif = -1
                    GoTo Final_fMontaProcUnif
                End If
            Else
                VB6Methods.MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
                fMontaProcUnif = -1
                GoTo Final_fMontaProcUnif
            End If
        Else
            VB6Methods.MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
            fMontaProcUnif = -1
            GoTo Final_fMontaProcUnif
        End If

        ' This is the reverse lookup. It finds every company whose parameter 30 points at the
        ' unified company code.
        sSql = "SELECT * FROM PARAMETRO_EMPRESA WHERE parEmpNroSequencial = 30"
        sSql = sSql & " AND parEmpConteudoParam='" & Replace(sCodEmpUnif, "'", "''") & "'"
        If tb IsNot Nothing Then tb.Close()
        tb = Nothing

        tb = CR77LibLogin.HSIS.BDConexao.Execute(sSql, Missing.Value, 0)

        ' The arrays are filled from index 1, so slot 0 is unused. ReDim Preserve grows the array
        ' one entry at a time and keeps earlier entries; with two matching companies, tbEmpUnif(1)
        ' and tbEmpUnif(2) are set and the upper bound is 2.
        t = 0
        Do While Not tb.EOF

            t = t + 1
            ReDim Preserve tbEmpUnif(t)
            tbEmpUnif(t) = CType(tb.Fields("parEmpCodEmpresa").Value, String)

            tb.MoveNext()

        Loop

        If t = 0 Then
            VB6Methods.MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
            fMontaProcUnif = -1
            GoTo Final_fMontaProcUnif
        End If

        ' Builds a parenthesised OR list so the later AND applies to the whole group. For
        ' companies A and B this gives "(parFilCodEmpresa = 'A' OR parFilCodEmpresa = 'B') AND
        ' parFilNroSequencial = 39".
        sSql = "SELECT * FROM PARAMETRO_FILIAL WHERE"
        For i = 1 To VB6ArrayMethods.UBound6(tbEmpUnif, 1)
            If i = 1 Then
                sSql = sSql & " (parFilCodEmpresa = '" & Replace(tbEmpUnif(i), "'", "''") & "'"
            Else
                sSql = sSql & " OR parFilCodEmpresa = '" & Replace(tbEmpUnif(i), "'", "''") & "'"
            End If
        Next
        sSql = sSql & ")"

        sSql = sSql & " AND parFilNroSequencial = 39"
        sSql = sSql & " ORDER BY parFilCodEmpresa, parFilNroFilial ASC"
        If tb IsNot Nothing Then tb.Close()
        tb = Nothing

        tb = CR77LibLogin.HSIS.BDConexao.Execute(sSql, Missing.Value, 0)

        If Not tb.EOF Then
            ' t is reused as the shared index of tbEmp, tbFil and tbFilUni. Entry t holds a source
            ' company, its branch number, and the branch of the unified company that branch maps
            ' to.
            t = 0
            Do While Not tb.EOF

                If Not IsDBNull(tb.Fields("parFilConteudoParam").Value) Then
                    If Trim(CType(tb.Fields("parFilConteudoParam").Value, String)) <> "" Then

                        ' The branch that parameter 39 names belongs to the unified company.
                        oModObj.CR_CodEmpresa = sCodEmpUnif
                        ' The parameter value is read as an Integer for this lookup, but stored as
                        ' a Short below.
                        sNomFilUnif = oModObj.CR_fGetNomeFilial(CType(tb.Fields("parFilConteudoParam").Value, Integer))

                        If Trim(sNomFilUnif) = "" Then
                            ' The message title names the company and branch of the offending row.
                            ' Entries already stored for earlier rows remain in the arrays.
                            VB6Methods.MsgBox6("Filial indicada pelo Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica ('" & tb.Fields("parFilCodEmpresa").Value & "'-" & tb.Fields("parFilNroFilial").Value & ")")
                            fMontaProcUnif = -1
                            GoTo Final_fMontaProcUnif
                        End If

                        t = t + 1
                        ReDim Preserve tbEmp(t)
                        ReDim Preserve tbFil(t)
                        ReDim Preserve tbFilUni(t)

                        tbEmp(t) = CType(tb.Fields("parFilCodEmpresa").Value, String)
                        tbFil(t) = CType(tb.Fields("parFilNroFilial").Value, Short)
                        tbFilUni(t) = CType(tb.Fields("parFilConteudoParam").Value, Short)

                    Else
                        VB6Methods.MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica ('" & tb.Fields("parFilCodEmpresa").Value & "'-" & tb.Fields("parFilNroFilial").Value & ")")
                        fMontaProcUnif = -1
                        GoTo Final_fMontaProcUnif
                    End If
                Else
                    VB6Methods.MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica ('" & tb.Fields("parFilCodEmpresa").Value & "'-" & tb.Fields("parFilNroFilial").Value & ")")
                    fMontaProcUnif = -1
                    GoTo Final_fMontaProcUnif
                End If
                tb.MoveNext()
            Loop
        Else
            VB6Methods.MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica")
            fMontaProcUnif = -1
            GoTo Final_fMontaProcUnif
        End If

        ' This point is reached only after every parameter 39 row has passed validation.
        fMontaProcUnif = 0

Final_fMontaProcUnif:
        ' Cleanup is shared by the success, validation-failure and error paths, and closes
        ' whichever recordset is still open.
        If tb IsNot Nothing Then tb.Close()
        tb = Nothing

        sSql = ""
        Exit Function

Erro_fMontaProcUnif:
        ' CR_TrataErros decides what happens next. A result of 4 retries the failing statement and
        ' 5 skips past it; anything else returns -1 through the cleanup.
        Select Case oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "MontaProcUnificado")
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fMontaProcUnif = -1
        Resume Final_fMontaProcUnif

    End Function


End Class
