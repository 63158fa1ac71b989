' Builds the company and branch mapping for unified processing from parameter tables. Company
' parameter 30 of the logged-in company gives the unified company code, which is kept in
' sCodEmpUnif. Every company whose parameter 30 holds that same code is gathered into tbEmpUnif.
' Branch parameter 39 of those companies then fills the parallel arrays tbEmp, tbFil and tbFilUni.
' All four arrays are filled from index 1 and leave index 0 unused.
#Region "Imreferences"
Option Strict Off
Option Explicit On

Imports System
Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports VBLibrary.VB6Methods
Imports VBLibrary.VB6ArrayMethods
#End Region

Partial Friend Class f76Dirf2015RRA
	Inherits VBLibrary.VB6Form
	
	''' <summary>
	''' The result is 0 on success. Every failure path assigns True, which Option Strict Off turns
	''' into -1, so callers should test for a nonzero value and read the arrays only after a 0
	''' result.
	''' </summary>
	Private Function fMontaProcUnif() As Short
		Dim sSQL As String
		Dim iNumProg As Short
		Dim i As Short
		Dim tRs As ADODB.Recordset
		Dim sNomeEmpUni As String
		Dim sNomeFilUni As String

        sSQL = ""

        ' Any runtime error jumps to the handler at the end, which can retry, skip or abort.
        On Error GoTo MontaProcUnificado_Erro

        sSQL = "SELECT * FROM PARAMETRO_EMPRESA WHERE parEmpCodEmpresa = '" & CR77LibLogin.HSIS.CodEmpresa & "'"
        sSQL = sSQL & " AND parEmpNroSequencial = 30"
        sSQL = sSQL & " ORDER BY parEmpCodEmpresa ASC"
        tRs = CR77LibLogin.HSIS.BDConexao.Execute(sSQL)

        ' A missing row, a null content and a blank content all fail with the same message. Only a
        ' non-blank code whose company-name lookup returns text is accepted.
        If Not tRs.EOF Then
            If Not IsDBNull(tRs("parEmpConteudoParam").Value) Then
                If Trim(tRs("parEmpConteudoParam").Value) <> "" Then
                    sCodEmpUnif = Trim(tRs("parEmpConteudoParam").Value)
                    sNomeEmpUni = CR77Lib.oModObj.CR_fBuscaEmpNome(sCodEmpUnif)

                    If Trim(sNomeEmpUni) = "" Then
                        MsgBox6("Empresa indicada pelo Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
                        fMontaProcUnif = True
                        GoTo MontaProcUnificado_Sair
                    End If
                Else
                    MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
                    fMontaProcUnif = True
                    GoTo MontaProcUnificado_Sair
                End If
            Else
                MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
                fMontaProcUnif = True
                GoTo MontaProcUnificado_Sair

            End If
        Else
            MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
            fMontaProcUnif = True
            GoTo MontaProcUnificado_Sair
        End If


        ' This search matches on content, so it finds the logged-in company itself and every other
        ' company mapped to the same unified code.
        sSQL = "SELECT * "
        sSQL = sSQL & "FROM PARAMETRO_EMPRESA WHERE parEmpNroSequencial = 30"
        sSQL = sSQL & " AND parEmpConteudoParam='" & sCodEmpUnif & "'"
        tRs.Close()
        tRs = CR77LibLogin.HSIS.BDConexao.Execute(sSQL)
        i = 0

        ' i counts the rows, and ReDim Preserve grows the array by one slot per row. For example,
        ' two matching companies give tbEmpUnif(1) and tbEmpUnif(2) with an upper bound of 2.
        While Not tRs.EOF
            i = i + 1
            ReDim Preserve tbEmpUnif(i)
            tbEmpUnif(i) = tRs("parEmpCodEmpresa").Value
            tRs.MoveNext()
        End While

        If i = 0 Then
            MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
            fMontaProcUnif = True
            GoTo MontaProcUnificado_Sair

        End If
		
		' The check above guarantees at least one company, so the first one always opens the
		' parenthesis that the closing one after the loop balances. Codes A and B give "
		' (parFilCodEmpresa = 'A' OR parFilCodEmpresa = 'B')".
		sSQL = "SELECT * FROM PARAMETRO_FILIAL WHERE"
		
		For i = 1 To UBound6(tbEmpUnif, 1)
			If i = 1 Then 
				sSQL = sSQL & " (parFilCodEmpresa = '" & tbEmpUnif(i) & "'"
			Else
				sSQL = sSQL & " OR parFilCodEmpresa = '" & tbEmpUnif(i) & "'"
			End If 
		Next

		sSQL = sSQL & ")"

		sSQL = sSQL & " AND parFilNroSequencial = 39"
		sSQL = sSQL & " ORDER BY parFilCodEmpresa, parFilNroFilial ASC"
        tRs.Close()
        tRs = CR77LibLogin.HSIS.BDConexao.Execute(sSQL)

        If Not tRs.EOF Then
            ' i is reused as the row count of the three parallel arrays. A single failing row
            ' aborts the whole build, so after a -1 result the arrays may still hold the rows read
            ' before it.
            i = 0
            While Not tRs.EOF
                If Not IsDBNull(tRs("parFilConteudoParam").Value) Then
                    If Trim(tRs("parFilConteudoParam").Value) <> "" Then
                        ' The unified company, whose branch parameter 39 names, is set before the
                        ' branch name lookup.
                        CR77Lib.oModObj.CR_CodEmpresa = sCodEmpUnif
                        sNomeFilUni = CR77Lib.oModObj.CR_fGetNomeFilial(tRs("parFilConteudoParam").Value)

                        If Trim(sNomeFilUni) = "" Then
                            MsgBox6("Filial indicada pelo Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica (" & Chr(39) & tRs("parFilCodEmpresa").Value & Chr(39) & "-" & tRs("parFilNroFilial").Value & ")")
                            fMontaProcUnif = True
                            GoTo MontaProcUnificado_Sair
                        Else
                            ' One index in tbEmp, tbFil and tbFilUni describes one branch: its
                            ' company, its branch number, and the unified company's branch it maps
                            ' to.
                            i = i + 1
                            ReDim Preserve tbEmp(i)
                            ReDim Preserve tbFil(i)
                            ReDim Preserve tbFilUni(i)

                            tbEmp(i) = tRs("parFilCodEmpresa").Value
                            tbFil(i) = tRs("parFilNroFilial").Value
                            tbFilUni(i) = tRs("parFilConteudoParam").Value
                        End If
                    Else
                        MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica (" & Chr(39) & tRs("parFilCodEmpresa").Value & Chr(39) & "-" & tRs("parFilNroFilial").Value & ")")
                        fMontaProcUnif = True
                        GoTo MontaProcUnificado_Sair
                    End If
                Else
                    MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica (" & Chr(39) & tRs("parFilCodEmpresa").Value & Chr(39) & "-" & tRs("parFilNroFilial").Value & ")")
                    fMontaProcUnif = True
                    GoTo MontaProcUnificado_Sair
                End If

                tRs.MoveNext()

            End While
        Else
            MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica")
            fMontaProcUnif = True
            GoTo MontaProcUnificado_Sair
        End If

        fMontaProcUnif = 0

MontaProcUnificado_Sair:
        ' Errors are ignored during cleanup, so closing an already closed recordset cannot
        ' re-enter the handler.
        On Error Resume Next
        If Not tRs Is Nothing Then tRs.Close()
        tRs = Nothing
        sSQL = ""
        Exit Function

MontaProcUnificado_Erro:
        ' The shared error routine picks the action. A value of 4 reruns the failing statement, 5
        ' continues with the next one, and anything else marks a failure and leaves through
        ' cleanup.
        iNumProg = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "MontaProcUnificado")
        Select Case iNumProg
            Case 4 'reexecuta o processamento
                Resume
            Case 5 'ignora o erro
                Resume Next
            Case Else
                fMontaProcUnif = True
                Resume MontaProcUnificado_Sair
        End Select
    End Function
End Class
