' Builds lookup tables that link companies and branches to a unified company, and loads one
' previdência guide's address and phone into form-level fields. fMontaProcUnif reads company
' parameter 30 to find the unified company. It then gathers every company whose parameter 30 names
' that company, and reads each of their branches' parameter 39 into the parallel tbEmp, tbFil and
' tbFilUni arrays. fPesqGrp fills address and telephone fields from one GPRS row. Both return 0 on
' success and -1 after showing a message, and both send runtime errors to CR_TrataErros, whose
' answer decides between retrying, skipping or giving up.
Option Strict Off
Option Explicit On

Imports ADODB

Partial Friend Class f77Rais2017AvPrj
	Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' Returns 0 once sCodEmpUnif, tbEmpUnif, tbEmp, tbFil and tbFilUni are filled, or -1 after the
    ''' first failed check; on -1 the arrays may hold partial contents from this call.
    ''' </summary>
    Private Function fMontaProcUnif() As Short

        Dim sSql As String
        Dim hRdo As ADODB.Recordset
        Dim iRetorno As Short
        Dim i, j As Short
        Dim sNomeEmp As String
        Dim sNomeFil As String


        On Error GoTo fMontaProcUnif_Err

        ' Only the first matching row is read; its trimmed parameter content becomes sCodEmpUnif.
        sSql = "SELECT * FROM PARAMETRO_EMPRESA WHERE parEmpCodEmpresa = '" & Replace(HSIS.CodEmpresa, "'", "''") & "'"
        sSql = sSql & " AND parEmpNroSequencial = 30"
        sSql = sSql & " ORDER BY parEmpCodEmpresa ASC"
        hRdo = HSIS.BDConexao.Execute(sSql, , 0)
        If Not hRdo.EOF Then
            If Not IsDBNull(hRdo.Fields("parEmpConteudoParam").Value) Then
                If Trim(hRdo.Fields("parEmpConteudoParam").Value) <> "" Then
                    sCodEmpUnif = Trim(hRdo.Fields("parEmpConteudoParam").Value)
                    sNomeEmp = oModObj.CR_fBuscaEmpNome(sCodEmpUnif)
                    ' An empty name from CR_fBuscaEmpNome is treated as an unknown company.
                    If Trim(sNomeEmp) = "" Then
                        MsgBox6("Empresa indicada pelo Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
                        fMontaProcUnif = -1
                        GoTo fMontaProcUnif_Sai
                    End If
                Else
                    MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
                    fMontaProcUnif = -1
                    GoTo fMontaProcUnif_Sai
                End If
            Else
                MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
                fMontaProcUnif = -1
                GoTo fMontaProcUnif_Sai
            End If
        Else
            MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
            fMontaProcUnif = -1
            GoTo fMontaProcUnif_Sai
        End If

        ' The first recordset is closed before hRdo is reused, because the exit path only closes
        ' the last one.
        hRdo.Close()
        hRdo = Nothing
        sSql = "SELECT * FROM PARAMETRO_EMPRESA WHERE parEmpNroSequencial = 30"
        sSql = sSql & " AND parEmpConteudoParam='" & Replace(sCodEmpUnif, "'", "''") & "'"
        hRdo = HSIS.BDConexao.Execute(sSql, , 0)
        ' The arrays are filled from index 1, so element 0 stays unused and the last index equals
        ' the row count.
        i = 0
        Do Until hRdo.EOF
            i = i + 1
            ReDim Preserve tbEmpUnif(0 To i)
            tbEmpUnif(i) = hRdo.Fields("parEmpCodEmpresa").Value
            hRdo.MoveNext()
        Loop
        If i = 0 Then
            MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
            fMontaProcUnif = -1
            GoTo fMontaProcUnif_Sai
        Else

            hRdo.Close()
            hRdo = Nothing
            sSql = "SELECT * FROM PARAMETRO_FILIAL WHERE"

            ' For companies 01 and 02 the clause becomes "(parFilCodEmpresa = '01' OR
            ' parFilCodEmpresa = '02')"; quotes inside codes are doubled so they stay inside the
            ' literal.
            For j = 1 To UBound6(tbEmpUnif, 1)
                If j = 1 Then
                    sSql = sSql & " (parFilCodEmpresa = '" & Replace(tbEmpUnif(j), "'", "''") & "'"
                Else
                    sSql = sSql & " OR parFilCodEmpresa = '" & Replace(tbEmpUnif(j), "'", "''") & "'"
                End If
            Next
            ' The closing parenthesis groups the OR list; without it AND would bind tighter and
            ' the parameter 39 filter would apply only to the last company.
            sSql = sSql & ")"

            sSql = sSql & " AND parFilNroSequencial = 39"
            ' Ordering by company and then branch fixes the order of entries in the parallel
            ' arrays.
            sSql = sSql & " ORDER BY parFilCodEmpresa, parFilNroFilial ASC"
            hRdo = HSIS.BDConexao.Execute(sSql, , 0)

            If Not hRdo.EOF Then

                ' i is reused as the count for the branch arrays.
                i = 0
                Do Until hRdo.EOF

                    ' Any branch row with a null or blank parameter 39 aborts the whole build,
                    ' even after earlier rows were stored.
                    If Not IsDBNull(hRdo.Fields("parFilConteudoParam").Value) Then
                        If Trim(hRdo.Fields("parFilConteudoParam").Value) <> "" Then
                            ' The unified company, whose branch parameter 39 names, is set on
                            ' oModObj before the branch name lookup.
                            oModObj.CR_CodEmpresa = sCodEmpUnif
                            sNomeFil = oModObj.CR_fGetNomeFilial(hRdo.Fields("parFilConteudoParam").Value)
                            If Trim(sNomeFil) = "" Then
                                MsgBox6("Filial indicada pelo Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica ('" & hRdo.Fields("parFilCodEmpresa").Value & "'" & "-" & hRdo.Fields("parFilNroFilial").Value & ")")
                                fMontaProcUnif = -1
                                GoTo fMontaProcUnif_Sai
                            End If
                            ' The same index i in tbEmp, tbFil and tbFilUni describes one branch:
                            ' its company, its number and the unified branch it maps to.
                            i = i + 1
                            ReDim Preserve tbEmp(0 To i)
                            ReDim Preserve tbFil(0 To i)
                            ReDim Preserve tbFilUni(0 To i)
                            tbEmp(i) = hRdo.Fields("parFilCodEmpresa").Value
                            tbFil(i) = hRdo.Fields("parFilNroFilial").Value
                            tbFilUni(i) = hRdo.Fields("parFilConteudoParam").Value
                        Else
                            MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica ('" & hRdo.Fields("parFilCodEmpresa").Value & "'" & "-" & hRdo.Fields("parFilNroFilial").Value & ")")
                            fMontaProcUnif = -1
                            GoTo fMontaProcUnif_Sai
                        End If
                    Else
                        MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica ('" & hRdo.Fields("parFilCodEmpresa").Value & "'" & "-" & hRdo.Fields("parFilNroFilial").Value & ")")
                        fMontaProcUnif = -1
                        GoTo fMontaProcUnif_Sai
                    End If

                    hRdo.MoveNext()
                Loop
            Else
                MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica")
                fMontaProcUnif = -1
                GoTo fMontaProcUnif_Sai
            End If

            fMontaProcUnif = 0
        End If

fMontaProcUnif_Sai:
        ' hRdo can be Nothing if the error path is reached before the first Execute succeeds.
        If Not hRdo Is Nothing Then
            hRdo.Close()
        End If
        hRdo = Nothing
        sSql = ""

        Exit Function

fMontaProcUnif_Err:
        ' Answer 4 retries the failing statement and 5 skips it; any other answer returns -1
        ' through the normal cleanup.
        iRetorno = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "MontaProcUnificado")
        Select Case iRetorno
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fMontaProcUnif = -1
        Resume fMontaProcUnif_Sai

    End Function

    ''' <summary>
    ''' Loads the GPRS row for the form's company sCodEmp and guide number pCodGRPS into the
    ''' form-level address and phone fields; returns 0 on success and -1 otherwise.
    ''' </summary>
    Private Function fPesqGrp(ByRef pCodGRPS As Short) As Short

        Dim sSql As String
        Dim hRdoGRPS As ADODB.Recordset
        Dim iResp As Short
        Dim [iS] As Short
        Dim sTelFone As String

        On Error GoTo fPesqGrp_Err

        ' Defaults are set first so the fields hold known values if the lookup fails.
        rua = " "
        numero = "0"
        complem = " "
        bairro = " "
        cep = "0"
        cdmunic = "0"
        cidade = " "
        estado = " "
        DDDTelefoneGrp = "0"
        NroTelefoneGrp = "0"

        sSql = "SELECT * FROM GPRS WHERE grpCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        ' The guide number is numeric, so it is appended without quotes.
        sSql = sSql & " AND grpCodGrps = " & pCodGRPS
        hRdoGRPS = HSIS.BDConexao.Execute(sSql, , 0)

        If hRdoGRPS.EOF Then
            MsgBox6("Guia da previdência inexistente! (" & pCodGRPS & ")", MsgBoxStyle.Information, "Crítica")
            fPesqGrp = -1
            GoTo fPesqGrp_Sai
        Else

            ' Address fields are overwritten before the phone check, so a bad phone leaves the
            ' address filled and both phone fields at "0".
            rua = hRdoGRPS.Fields("grpEndRuaCEI").Value
            numero = hRdoGRPS.Fields("grpEndNumeroCEI").Value
            complem = hRdoGRPS.Fields("grpEndComplemCEI").Value
            bairro = hRdoGRPS.Fields("grpEndBairroCEI").Value
            cep = hRdoGRPS.Fields("grpEndCEPCEI").Value
            cdmunic = hRdoGRPS.Fields("grpCodMunIBGE").Value
            cidade = hRdoGRPS.Fields("grpEndCidadeCEI").Value
            estado = hRdoGRPS.Fields("grpEndEstadoCEI").Value

            sTelFone = Trim(hRdoGRPS.Fields("grpTelefoneCEI").Value)

            ' The phone must look like DDD-number: "11-12345678" gives iS = 3, DDD "11" and number
            ' "12345678".
            [iS] = InStr(sTelFone, "-")
            If [iS] = 0 Then
                iResp = oErr.CR_Msg(374, 16, "RAIS Grp: " & pCodGRPS)
                fPesqGrp = -1
                GoTo fPesqGrp_Sai
            Else
                If Not IsNumeric6(Mid(sTelFone, 1, [iS] - 1)) Then
                    iResp = oErr.CR_Msg(374, 16, "RAIS Grp: " & pCodGRPS)
                    fPesqGrp = -1
                    GoTo fPesqGrp_Sai
                Else
                    ' Len6 as the Mid length just takes everything after the hyphen.
                    If Not IsNumeric6(Mid(sTelFone, [iS] + 1, Len6(sTelFone))) Then
                        iResp = oErr.CR_Msg(374, 16, "RAIS Grp: " & pCodGRPS)
                        fPesqGrp = -1
                        GoTo fPesqGrp_Sai
                    Else
                        DDDTelefoneGrp = Mid(sTelFone, 1, [iS] - 1)
                        NroTelefoneGrp = Mid(sTelFone, [iS] + 1, Len6(sTelFone))
                    End If
                End If
            End If

            fPesqGrp = 0
        End If

fPesqGrp_Sai:
        ' The recordset is closed here on every exit path, including the early returns.
        If Not hRdoGRPS Is Nothing Then
            hRdoGRPS.Close()
        End If
        hRdoGRPS = Nothing
        sSql = ""

        Exit Function

fPesqGrp_Err:
        ' Same retry, skip or give-up handling as fMontaProcUnif, with the guide number in the
        ' context text.
        iResp = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "RAIS Grp: " & pCodGRPS)
        Select Case iResp
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fPesqGrp = -1
        Resume fPesqGrp_Sai

    End Function
End Class
