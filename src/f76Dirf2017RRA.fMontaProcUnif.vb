' Builds the unified-process mapping for this form from company and branch parameters. The current
' company's parameter 30 names a unified company, which is stored in sCodEmpUnif. Every company
' whose parameter 30 holds that same code is collected into tbEmpUnif. Branch parameter 39 of all
' those companies then fills the parallel arrays tbEmp, tbFil and tbFilUni. A missing or blank
' parameter, or a name lookup that returns blank, shows a critical message and returns -1; success
' returns 0.
Imports VBLibrary

Partial Class f76Dirf2017RRA
    Inherits VB6Form

    ''''''''''''''''''''''''''''''
    'Montagem do Processo Unificado
    ''''''''''''''''''''''''''''''
    Private Function fMontaProcUnif() As Short
        Dim sSQL As String = ""
        Dim iRetorno, iCtEmp, iCtFil As Short
        Dim sNomeEmpresa As String = ""
        Dim sNome As String = ""

        On Error GoTo TrataErro

        ' Single quotes in the company code are doubled so the code stays inside the SQL string
        ' literal.
        sSQL = "SELECT * FROM PARAMETRO_EMPRESA" & " WHERE parEmpCodEmpresa = '" & Replace(HSIS.CodEmpresa, "'", "''") & "'"
        sSQL = sSQL & " AND parEmpNroSequencial = 30"
        sSQL = sSQL & " ORDER BY parEmpCodEmpresa ASC"
        Dim oRs As ADODB.Recordset = HSIS.BDConexao.Execute(sSQL)
        If Not oRs.EOF Then
            If Not IsDBNull(oRs("parEmpConteudoParam").Value) Then
                If Trim(oRs("parEmpConteudoParam").Value) <> "" Then
                    sCodEmpUnif = Trim(oRs("parEmpConteudoParam").Value)
                    ' A blank name from the lookup is treated as meaning the company does not
                    ' exist.
                    sNomeEmpresa = oModObj.CR_fBuscaEmpNome(sCodEmpUnif)
                    If Trim(sNomeEmpresa) = "" Then
                        VB6Methods.MsgBox6("Empresa indicada pelo Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Crítica")
                        fMontaProcUnif = -1 : GoTo Finalizar
                    End If
                Else
                    VB6Methods.MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Crítica")
                    fMontaProcUnif = -1 : GoTo Finalizar
                End If
            Else
                VB6Methods.MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Crítica")
                fMontaProcUnif = -1 : GoTo Finalizar
            End If
        Else
            VB6Methods.MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Crítica")
            fMontaProcUnif = -1 : GoTo Finalizar
        End If

        ' This is the reverse lookup: it gathers every company configured with the same unified
        ' code as one group.
        sSQL = "SELECT * FROM PARAMETRO_EMPRESA WHERE parEmpNroSequencial = 30"
        sSQL = sSQL & " AND parEmpConteudoParam='" & Replace(sCodEmpUnif, "'", "''") & "'"
        oRs.Close()
        oRs = HSIS.BDConexao.Execute(sSQL)
        iCtEmp = 0
        While Not oRs.EOF
            iCtEmp = iCtEmp + 1
            ' The array grows by one slot per row and index 0 is never filled, so three matching
            ' companies end up at indexes 1 to 3.
            ReDim Preserve tbEmpUnif(0 To iCtEmp)
            tbEmpUnif(iCtEmp) = oRs("parEmpCodEmpresa").Value
            oRs.MoveNext()
        End While
        If iCtEmp = 0 Then
            VB6Methods.MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Crítica")
            fMontaProcUnif = -1 : GoTo Finalizar
        End If

        'CR 14/04/2016
        sSQL = "SELECT * FROM PARAMETRO_FILIAL WHERE"
        ' This builds an OR chain that opens with a parenthesis, for example "(parFilCodEmpresa =
        ' 'A' OR parFilCodEmpresa = 'B')". The closing parenthesis keeps the parameter 39 filter
        ' applied to the whole group. The loop starts at 1 to skip the unused slot 0.
        For iCtEmp = 1 To VB6ArrayMethods.UBound6(tbEmpUnif, 1)
            If iCtEmp = 1 Then
                sSQL = sSQL & " (parFilCodEmpresa = '" & Replace(tbEmpUnif(iCtEmp), "'", "''") & "'"
            Else
                sSQL = sSQL & " OR parFilCodEmpresa = '" & Replace(tbEmpUnif(iCtEmp), "'", "''") & "'"
            End If
        Next
        sSQL = sSQL & ")"
        sSQL = sSQL & " AND parFilNroSequencial = 39"
        sSQL = sSQL & " ORDER BY parFilCodEmpresa, parFilNroFilial ASC"
        oRs.Close()
        oRs = HSIS.BDConexao.Execute(sSQL)
        If Not oRs.EOF Then
            iCtFil = 0
            While Not oRs.EOF
                If Not IsDBNull(oRs("parFilConteudoParam").Value) Then
                    If Trim(oRs("parFilConteudoParam").Value) <> "" Then
                        ' The unified company, whose branch parameter 39 names.
                        oModObj.CR_CodEmpresa = sCodEmpUnif
                        ' The branch is looked up under the unified company, so parameter 39 must
                        ' name an existing branch of that company.
                        sNome = oModObj.CR_fGetNomeFilial(oRs("parFilConteudoParam").Value)
                        If Trim(sNome) = "" Then
                            ' The message title shows the company and branch of the failing row. A
                            ' failure part way through the loop returns -1 and leaves the arrays
                            ' holding only the rows read so far.
                            VB6Methods.MsgBox6("Filial indicada pelo Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Crítica ('" & oRs("parFilCodEmpresa").Value & "'-" & oRs("parFilNroFilial").Value & ")")
                            fMontaProcUnif = -1 : GoTo Finalizar
                        End If
                        iCtFil = iCtFil + 1
                        ' The three arrays are grown together so that one index links a company,
                        ' its branch and that branch's unified branch.
                        ReDim Preserve tbEmp(0 To iCtFil)
                        ReDim Preserve tbFil(0 To iCtFil)
                        ReDim Preserve tbFilUni(0 To iCtFil)
                        tbEmp(iCtFil) = oRs("parFilCodEmpresa").Value
                        tbFil(iCtFil) = oRs("parFilNroFilial").Value
                        tbFilUni(iCtFil) = oRs("parFilConteudoParam").Value
                    Else
                        VB6Methods.MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Crítica ('" & oRs("parFilCodEmpresa").Value & "'-" & oRs("parFilNroFilial").Value & ")")
                        fMontaProcUnif = -1 : GoTo Finalizar
                    End If
                Else
                    VB6Methods.MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Crítica ('" & oRs("parFilCodEmpresa").Value & "'-" & oRs("parFilNroFilial").Value & ")")
                    fMontaProcUnif = -1 : GoTo Finalizar
                End If
                oRs.MoveNext()
            End While
        Else
            VB6Methods.MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Crítica")
            fMontaProcUnif = -1 : GoTo Finalizar
        End If

        fMontaProcUnif = 0
Finalizar:
        ' Every success and failure path passes through here. The recordset is closed only if it
        ' is still open.
        If Not oRs Is Nothing AndAlso oRs.State <> ADODB.ObjectStateEnum.adStateClosed Then : oRs.Close() : End If : oRs = Nothing
        sSQL = ""
        Return fMontaProcUnif
TrataErro:
        ' The error handler's return value decides what happens next. A return of 4 runs the
        ' failing statement again, 5 continues after it, and any other value ends the function
        ' with -1.
        iRetorno = oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "MontaProcUnificado")
        Select Case iRetorno
            Case 4 : Resume
            Case 5 : Resume Next
        End Select
        fMontaProcUnif = -1 : Resume Finalizar
    End Function

End Class
