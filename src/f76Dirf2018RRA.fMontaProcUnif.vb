' Builds the mapping used by a unified process: it reads company parameter 30 of the current
' company to find the unified company, then collects every company whose parameter 30 names that
' same company. It then loads branch parameter 39 for all of those companies into the parallel
' arrays tbEmp, tbFil and tbFilUni. The unified company code and these arrays are form-level state
' that later code reads. The function returns False (0) on success and True (-1) after showing a
' message on any missing or invalid parameter.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports VBLibrary.VB6Methods
Imports VBLibrary.VB6ArrayMethods
Partial Friend Class f76Dirf2018RRA
	Inherits VBLibrary.VB6Form
	
	
	Private Function fMontaProcUnif() As Short
		
		Dim sSql As String
		Dim iResult As Short
		Dim i, j As Short
		Dim sNomEmp As String
		Dim sNomFil As String
		Dim rsAux As ADODB.Recordset
		
		On Error GoTo Trata_Erro
		
		' Embedded quotes in the company code are doubled so they cannot end the SQL literal.
		sSql = "SELECT * FROM PARAMETRO_EMPRESA WHERE parEmpCodEmpresa = '" & Replace(HSIS.CodEmpresa, "'", "''") & "'"
		sSql = sSql & " AND parEmpNroSequencial = 30"
		sSql = sSql & " ORDER BY parEmpCodEmpresa ASC"
		rsAux = HSIS.BDConexao.Execute(sSql)
		If Not rsAux.EOF() Then
			
			If Not IsDBNull(rsAux.Fields("parEmpConteudoParam").Value) Then
				If Trim(rsAux.Fields("parEmpConteudoParam").Value) <> "" Then
					sCodEmpUnif = Trim(rsAux.Fields("parEmpConteudoParam").Value)
					
					' An empty name is taken as a sign that the company parameter 30 points to
					' does not exist.
					sNomEmp = oModObj.CR_fBuscaEmpNome(sCodEmpUnif)
					If Trim(sNomEmp) = "" Then
						Call MsgBox6("Empresa indicada pelo Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
						fMontaProcUnif = True
						GoTo Final_Padrao
					End If
					
				Else
					Call MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
					fMontaProcUnif = True
					GoTo Final_Padrao
				End If
			Else
				Call MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
				fMontaProcUnif = True
				GoTo Final_Padrao
			End If
		Else
			Call MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
			fMontaProcUnif = True
			GoTo Final_Padrao
		End If
		
		'Buscando as empresa do processo unificado
		sSql = "SELECT * FROM PARAMETRO_EMPRESA WHERE parEmpNroSequencial = 30"
		' This query matches every company sharing the same unified company, including the current
		' one.
		sSql = sSql & " AND parEmpConteudoParam='" & Replace(sCodEmpUnif, "'", "''") & "'"
		rsAux.Close()
		rsAux = HSIS.BDConexao.Execute(sSql)
		' The arrays are grown one slot per row from index 1, so index 0 is never filled; for
		' example, three matching companies give tbEmpUnif(1) to tbEmpUnif(3).
		i = 0
		Do While Not rsAux.EOF()
			i = i + 1
			ReDim Preserve tbEmpUnif(i)
			tbEmpUnif(i) = rsAux.Fields("parEmpCodEmpresa").Value
			rsAux.MoveNext()
		Loop 
		
		If i = 0 Then
			Call MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
			fMontaProcUnif = True
			GoTo Final_Padrao
		End If
		
		sSql = "SELECT * FROM PARAMETRO_FILIAL WHERE"
		
		' For companies A and B this yields "(parFilCodEmpresa = 'A' OR parFilCodEmpresa = 'B')".
		' The opening parenthesis is added only when j is 1, which depends on the earlier check
		' that at least one company was found.
		For j = 1 To UBound6(tbEmpUnif, 1)
			If j = 1 Then
				sSql = sSql & " (parFilCodEmpresa = '" & Replace(tbEmpUnif(j), "'", "''") & "'"
			Else
				sSql = sSql & " OR parFilCodEmpresa = '" & Replace(tbEmpUnif(j), "'", "''") & "'"
			End If
		Next 
		sSql = sSql & ")"
		sSql = sSql & " AND parFilNroSequencial = 39"
		sSql = sSql & " ORDER BY parFilCodEmpresa, parFilNroFilial ASC"
		rsAux.Close()
		rsAux = HSIS.BDConexao.Execute(sSql)
		
		If Not rsAux.EOF() Then
			i = 0
			' The first branch with empty content, or content naming no branch of the unified
			' company, stops the whole build. Arrays already grown stay partly filled.
			Do While Not rsAux.EOF()
				If Not IsDBNull(rsAux.Fields("parFilConteudoParam").Value) Then
					If Trim(rsAux.Fields("parFilConteudoParam").Value) <> "" Then
						
						' The unified company, whose branch parameter 39 names, is set before the
						' branch-name lookup, which takes only a branch number.
						oModObj.CR_CodEmpresa = sCodEmpUnif
						
						sNomFil = oModObj.CR_fGetNomeFilial(rsAux.Fields("parFilConteudoParam").Value)
						If Trim(sNomFil) = "" Then
							Call MsgBox6("Filial indicada pelo Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica ('" & rsAux.Fields("parFilCodEmpresa").Value & "'-" & rsAux.Fields("parFilNroFilial").Value & ")")
							fMontaProcUnif = True
							GoTo Final_Padrao
						End If
						
						' The same index i links the source company, its branch and the unified
						' branch that branch maps to.
						i = i + 1
						ReDim Preserve tbEmp(i)
						ReDim Preserve tbFil(i)
						ReDim Preserve tbFilUni(i)
						tbEmp(i) = rsAux.Fields("parFilCodEmpresa").Value
						tbFil(i) = rsAux.Fields("parFilNroFilial").Value
						tbFilUni(i) = rsAux.Fields("parFilConteudoParam").Value
						
					Else
						Call MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica ('" & rsAux.Fields("parFilCodEmpresa").Value & "'-" & rsAux.Fields("parFilNroFilial").Value & ")")
						fMontaProcUnif = True
						GoTo Final_Padrao
					End If
				Else
					Call MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica ('" & rsAux.Fields("parFilCodEmpresa").Value & "'-" & rsAux.Fields("parFilNroFilial").Value & ")")
					fMontaProcUnif = True
					GoTo Final_Padrao
				End If
				
				rsAux.MoveNext()
			Loop 
		Else
			
			Call MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica")
			fMontaProcUnif = True
			GoTo Final_Padrao
			
		End If
		
		fMontaProcUnif = False
		
' Reached on success and failure alike. rsAux is Nothing only if the first query failed, and
' closed if a later one failed.
Final_Padrao: 
		If Not rsAux Is Nothing AndAlso rsAux.State <> ADODB.ObjectStateEnum.adStateClosed Then
			rsAux.Close()
		End If
		rsAux = Nothing
		sSql = ""
		Exit Function
		
Trata_Erro: 
		' A result of 4 retries the failing statement and 5 skips it. Any other result ends the
		' function with True.
		iResult = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "MontaProcUnificado")
		Select Case iResult
			Case 4
				Resume 
			Case 5
				Resume Next
		End Select
		fMontaProcUnif = True
		Resume Final_Padrao
		
	End Function
End Class
