' Builds the mapping used for unified processing and loads a social-security guide's address and
' phone into form-level fields. fMontaProcUnif reads company parameter 30 of the logged-in company
' to get the unified company code (sCodEmpUnif). It then collects every company whose parameter 30
' names that code into tbEmpUnif. From their branch parameter 39 it fills the parallel arrays
' tbEmp, tbFil and tbFilUni. fPesqGrp reads one GPRS row for sCodEmp and splits its phone into
' area code and number. Both functions return 0 on success, or -1 after showing a message.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VBLibrary
Partial Friend Class f76Rais2009
	Inherits VBLibrary.VB6Form
	
	
	Private Function fMontaProcUnif() As Short
		
        Dim sSQL As String = ""
		
        Dim nResp As Short
        Dim i As Short
		Dim j As Short
		
        Dim sNome As String = ""
        Dim sRetorno As String = ""

        On Error GoTo TrataErro
		
		' Single quotes in the company code are doubled so the value stays inside the SQL string
		' literal.
		sSQL = "SELECT * FROM PARAMETRO_EMPRESA WHERE parEmpCodEmpresa = '" & Replace(CR77LibLogin.HSIS.CodEmpresa, "'", "''") & "'"
		sSQL = sSQL & " AND parEmpNroSequencial = 30"
		sSQL = sSQL & " ORDER BY parEmpCodEmpresa ASC"
		
		Dim rdoP As Recordset = CR77LibLogin.HSIS.BDConexao.Execute(sSQL)
		
		' A missing row, a null value and a blank value all count as the same failure and show the
		' same message.
		If rdoP.EOF() = True Then
			VB6Methods.MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
			fMontaProcUnif = -1
            GoTo sFim
        Else
            If IsDBNull(rdoP.Fields("parEmpConteudoParam").Value) = True Then
                VB6Methods.MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
                fMontaProcUnif = -1
                GoTo sFim
            Else
                If Trim(rdoP.Fields("parEmpConteudoParam").Value) = "" Then
                    VB6Methods.MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
                    fMontaProcUnif = -1
                    GoTo sFim
                Else
                    sCodEmpUnif = Trim(rdoP.Fields("parEmpConteudoParam").Value)
                    ' An empty name from the lookup means the unified company code points to no
                    ' existing company.
                    sNome = CR77Lib.oModObj.CR_fBuscaEmpNome(sCodEmpUnif)
                    If Trim(sNome) = "" Then
                        VB6Methods.MsgBox6("Empresa indicada pelo Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
                        fMontaProcUnif = -1
                        GoTo sFim
                    End If
                End If
            End If
        End If

        ' This query matches by content, not by company, so it returns the logged-in company too,
        ' since its own parameter 30 holds sCodEmpUnif.
        sSQL = "SELECT * FROM PARAMETRO_EMPRESA WHERE parEmpNroSequencial = 30"
        sSQL = sSQL & " AND parEmpConteudoParam='" & Replace(sCodEmpUnif, "'", "''") & "'"

        rdoP.Close()
        rdoP = Nothing
        rdoP = CR77LibLogin.HSIS.BDConexao.Execute(sSQL)

        ' j counts matches and sizes the array with ReDim Preserve, so the array is 1-based and
        ' slot 0 is unused.
        j = 0
        Do While rdoP.EOF() = False
            j = j + 1
            ReDim Preserve tbEmpUnif(j)
            tbEmpUnif(j) = rdoP.Fields("parEmpCodEmpresa").Value
            rdoP.MoveNext()
        Loop

        ' Reaching here with j = 0 means the company list is empty, and the branch query below
        ' cannot be built.
        If j = 0 Then
            VB6Methods.MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
            fMontaProcUnif = -1
            GoTo sFim
        End If

        ' The companies are joined with OR inside one parenthesis so that the AND below applies to
        ' all of them. For example, A and B give "(parFilCodEmpresa = 'A' OR parFilCodEmpresa =
        ' 'B') AND parFilNroSequencial = 39".
        sSQL = "SELECT * FROM PARAMETRO_FILIAL WHERE"
        For i = 1 To VB6ArrayMethods.UBound6(tbEmpUnif, 1)
            If i = 1 Then
                sSQL = sSQL & " (parFilCodEmpresa = '" & Replace(tbEmpUnif(i), "'", "''") & "'"
            Else
                sSQL = sSQL & " OR parFilCodEmpresa = '" & Replace(tbEmpUnif(i), "'", "''") & "'"
            End If
        Next i
        sSQL = sSQL & ")"

        sSQL = sSQL & " AND parFilNroSequencial = 39"
		sSQL = sSQL & " ORDER BY parFilCodEmpresa, parFilNroFilial ASC"
		
		rdoP.Close()
		rdoP = Nothing
		rdoP = CR77LibLogin.HSIS.BDConexao.Execute(sSQL)
		
		' The first branch with a null or blank parameter 39, or one that names an unknown branch,
		' stops the whole build with -1.
		If rdoP.EOF() = False Then
			j = 0
			Do While rdoP.EOF() = False 
                If IsDBNull(rdoP.Fields("parFilConteudoParam").Value) = True Then
                    VB6Methods.MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica ('" & rdoP.Fields("parFilCodEmpresa").Value & "'-" & rdoP.Fields("parFilNroFilial").Value & ")")
                    fMontaProcUnif = -1
                    GoTo sFim
                Else
                    If Trim(rdoP.Fields("parFilConteudoParam").Value) = "" Then
                        VB6Methods.MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica ('" & rdoP.Fields("parFilCodEmpresa").Value & "'-" & rdoP.Fields("parFilNroFilial").Value & ")")
                        fMontaProcUnif = -1
                        GoTo sFim
                    Else
                        ' Set to the unified company, whose branch parameter 39 names, before the
                        ' branch name is looked up.
                        CR77Lib.oModObj.CR_CodEmpresa = sCodEmpUnif
                        ' Parameter 39 holds a branch number of the unified company. If the
                        ' content is not numeric, CInt raises an error, which is handled by
                        ' TrataErro.
                        sRetorno = CR77Lib.oModObj.CR_fGetNomeFilial(CInt(rdoP.Fields("parFilConteudoParam").Value))
                        If Trim(sRetorno) = "" Then
                            VB6Methods.MsgBox6("Filial indicada pelo Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica ('" & rdoP.Fields("parFilCodEmpresa").Value & "'-" & rdoP.Fields("parFilNroFilial").Value & ")")
                            fMontaProcUnif = -1
                            GoTo sFim
                        Else
                            ' One index j ties the three arrays together. tbEmp(j) and tbFil(j)
                            ' are the source company and branch, and tbFilUni(j) is the branch
                            ' they map to in the unified company.
                            j = j + 1
                            ReDim Preserve tbEmp(j)
                            ReDim Preserve tbFil(j)
                            ReDim Preserve tbFilUni(j)
                            tbEmp(j) = rdoP.Fields("parFilCodEmpresa").Value
                            tbFil(j) = rdoP.Fields("parFilNroFilial").Value
                            tbFilUni(j) = rdoP.Fields("parFilConteudoParam").Value
                        End If
                    End If
                End If
                rdoP.MoveNext()
            Loop
		Else
            VB6Methods.MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica")
            fMontaProcUnif = -1
            GoTo sFim
        End If

        fMontaProcUnif = 0

sFim: 
        ' The success path and every failure path share this cleanup, so the recordset is closed
        ' exactly once here.
        If Not rdoP Is Nothing Then
            rdoP.Close()
        End If
        rdoP = Nothing
        sSQL = ""

Exit Function

TrataErro:

        ' The shared handler decides what happens next. Result 4 retries the failing statement,
        ' result 5 continues after it, and any other result returns -1 through sFim.
        nResp = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "MontaProcUnificado")

        Select Case nResp
            Case 4
                Resume
            Case 5
                Resume Next
        End Select

        fMontaProcUnif = -1
        Resume sFim
	End Function
	
	''' <summary>
	''' Looks up the guide by sCodEmp and pCodGRPS and fills the address and phone fields shared
	''' with the rest of the form.
	''' </summary>
	Private Function fPesqGrp(ByRef pCodGRPS As Short) As Short
		
		Dim sSQL As String = ""
		
		Dim i As Short
		Dim j As Short
		
        Dim sRetorno As String = ""

        On Error GoTo TrataErro

        ' Defaults are set before the query, so a failed lookup leaves placeholders: blanks for
        ' text fields and "0" for numeric ones.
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

        sSQL = "SELECT * FROM GPRS WHERE grpCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        sSQL = sSQL & " AND grpCodGrps = " & CStr(pCodGRPS)

        Dim rdoP As Recordset = CR77LibLogin.HSIS.BDConexao.Execute(sSQL)

        ' A missing guide is reported with the guide code, and the defaults above are kept.
        If rdoP.EOF() = True Then
            VB6Methods.MsgBox6("Guia da previdência inexistente! (" & CStr(pCodGRPS) & ")", MsgBoxStyle.Information, "Crítica")
            fPesqGrp = -1
            GoTo sFim
        End If

        rua = rdoP.Fields("grpEndRuaCEI").Value

        numero = rdoP.Fields("grpEndNumeroCEI").Value

        complem = rdoP.Fields("grpEndComplemCEI").Value

        bairro = rdoP.Fields("grpEndBairroCEI").Value

        cep = rdoP.Fields("grpEndCEPCEI").Value

        cdmunic = rdoP.Fields("grpCodMunIBGE").Value

        cidade = rdoP.Fields("grpEndCidadeCEI").Value

        estado = rdoP.Fields("grpEndEstadoCEI").Value

        ' The phone must have the form "area-number". For "11-5555", InStr gives j = 3, so the
        ' area code is "11" and the number is "5555".
        sRetorno = Trim(rdoP.Fields("grpTelefoneCEI").Value)
        j = InStr(sRetorno, "-")
        ' No hyphen, or a non-numeric part on either side, shows message 374 and returns -1. In
        ' that case the phone fields keep "0".
        If j = 0 Then
            CR77Lib.oErr.CR_Msg(374, 16, "RAIS Grp: " & CStr(pCodGRPS))
            fPesqGrp = -1
            GoTo sFim
        Else
            If VB6Methods.IsNumeric6(Mid(sRetorno, 1, j - 1)) = False Then
                CR77Lib.oErr.CR_Msg(374, 16, "RAIS Grp: " & CStr(pCodGRPS))
                fPesqGrp = -1
                GoTo sFim
            Else
                ' Mid from j + 1 with the full length as count simply takes the rest of the string
                ' after the hyphen.
                If VB6Methods.IsNumeric6(Mid(sRetorno, j + 1, VB6Methods.Len6(sRetorno))) = False Then
                    CR77Lib.oErr.CR_Msg(374, 16, "RAIS Grp: " & CStr(pCodGRPS))
                    fPesqGrp = -1
                    GoTo sFim
                Else
                    DDDTelefoneGrp = Mid(sRetorno, 1, j - 1)
                    NroTelefoneGrp = Mid(sRetorno, j + 1, VB6Methods.Len6(sRetorno))
                End If
            End If
        End If

        fPesqGrp = 0

sFim:
        If Not rdoP Is Nothing Then
            rdoP.Close()
        End If
        rdoP = Nothing
        sSQL = ""

Exit Function

TrataErro:

        ' Same handling as in fMontaProcUnif, but the result goes into i and the context text
        ' carries the guide code.
        i = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "RAIS Grp: " & CStr(pCodGRPS))

        Select Case i
            Case 4
                Resume
            Case 5
                Resume Next
        End Select

        fPesqGrp = -1
        Resume sFim
    End Function
End Class
