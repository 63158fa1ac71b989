' Builds the branch unification map for the logged-in company. Company parameter 30 names the
' unifying company, every company whose parameter 30 names that same company is gathered, and each
' of their branches' parameter 39 names a branch of the unifying company. fMontaProcUnif fills the
' class-level sCodEmpUnif, tbEmpUnif and the parallel arrays tbEmp, tbFil and tbFilUni, all used
' from index 1, and returns 0 on success or -1 after a message. Each query reuses R after the
' previous recordset is closed, and any missing or blank parameter aborts the whole build.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Math

Partial Friend Class f76Dirf2007Retr
    Inherits VBLibrary.VB6Form

    Public WithEvents Label16 As VBLibrary.VB6Label
    Public WithEvents Label2 As VBLibrary.VB6Label
    Public WithEvents Frame6 As VBLibrary.VB6Frame
    Public WithEvents Label10 As VBLibrary.VB6Label
    Public WithEvents Label11 As VBLibrary.VB6Label
    Public WithEvents Frame4 As VBLibrary.VB6Frame
    Public WithEvents Label14 As VBLibrary.VB6Label
    Public WithEvents CMDialog1_old As VBLibrary.VB6CommonDialog
    Public WithEvents cmdRelEsp As VBLibrary.VB6CommandButton
    Public WithEvents cmdGera As VBLibrary.VB6CommandButton
    Public WithEvents cmdOK As VBLibrary.VB6CommandButton
    Public WithEvents CRTBAR1 As CRToolBar80.CRTBAR
    Public WithEvents Shape1 As VBLibrary.VB6Shape
    Public WithEvents Label1 As VBLibrary.VB6Label

	Private Function fMontaProcUnif() As Short	
		Dim sSql As String
		Dim U As Short		
		
		Dim R As ADODB.Recordset 
		
		Dim sRazSocEmp As String
		Dim sFilFantasia As String
		
        On Error GoTo Err_Rotina
		
		sFilFantasia = ""
		sRazSocEmp = ""
		
		'Busca da Empresa unificadora
		'-----------------------------
		sSql = "SELECT * FROM PARAMETRO_EMPRESA " & "WHERE parEmpCodEmpresa = '" & Replace(CR77LibLogin.HSIS.CodEmpresa, "'", "''") & "'"
		sSql = sSql & " AND parEmpNroSequencial = 30"
		sSql = sSql & " ORDER BY parEmpCodEmpresa ASC"
		
		' Only the first row is read. An empty result, a Null value and a blank value all end in
		' the same message with -1.
		R = CR77LibLogin.HSIS.BDConexao.Execute(sSql, , 0)
		If Not R.EOF Then
			If Not IsDBNull(R.Fields("parEmpConteudoParam").Value) Then
				If Trim(R.Fields("parEmpConteudoParam").Value) <> "" Then
					sCodEmpUnif = Trim(R.Fields("parEmpConteudoParam").Value)
					
					' An empty name from the lookup is taken to mean the named company does not
					' exist.
					sRazSocEmp = CR77Lib.oModObj.CR_fBuscaEmpNome(sCodEmpUnif)
					
					If Trim(sRazSocEmp) = "" Then
						VBLibrary.VB6Methods.MsgBox6("Empresa indicada pelo Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
						fMontaProcUnif = -1
						GoTo Exit_PRINCIPAL
					End If
				Else
					VBLibrary.VB6Methods.MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
					fMontaProcUnif = -1
					GoTo Exit_PRINCIPAL
				End If
			Else
				VBLibrary.VB6Methods.MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
				fMontaProcUnif = -1
				GoTo Exit_PRINCIPAL
			End If
		Else
			VBLibrary.VB6Methods.MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
			fMontaProcUnif = -1
			GoTo Exit_PRINCIPAL
		End If
		
		'Buscar todas as empresas que estão com a Empresa do Usuário como Unificadoras
		'------------------------------------------------------------------------------
		
		sSql = "SELECT * FROM PARAMETRO_EMPRESA " & "WHERE parEmpNroSequencial = 30"
		' Quotes are doubled so a code containing an apostrophe stays inside the SQL literal.
		sSql = sSql & " AND parEmpConteudoParam='" & Replace(sCodEmpUnif, "'", "''") & "'"
		R.Close()
		R = Nothing
		
		R = CR77LibLogin.HSIS.BDConexao.Execute(sSql, , 0)
		
		' U counts matching companies. ReDim Preserve grows tbEmpUnif by one per row and leaves
		' index 0 unused, so the upper bound ends equal to U.
		U = 0
		While Not R.EOF
			U = U + 1
			ReDim Preserve tbEmpUnif(U)
			tbEmpUnif(U) = R.Fields("parEmpCodEmpresa").Value
			R.MoveNext()
		End While 
		
		If U = 0 Then
			VBLibrary.VB6Methods.MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
			fMontaProcUnif = -1
			GoTo Exit_PRINCIPAL
		End If
		
		sSql = "SELECT * FROM PARAMETRO_FILIAL " & "WHERE"
		Dim t As Short
		' The companies are joined into one parenthesised OR group so the later AND applies to all
		' of them. For tbEmpUnif holding 01 and 02, the clause becomes (parFilCodEmpresa = '01' OR
		' parFilCodEmpresa = '02') AND parFilNroSequencial = 39.
		For t = 1 To VBLibrary.VB6ArrayMethods.UBound6(tbEmpUnif, 1)
			
			If t = 1 Then
				sSql = sSql & " (parFilCodEmpresa = '" & Replace(tbEmpUnif(t), "'", "''") & "'"
			Else
				sSql = sSql & " OR parFilCodEmpresa = '" & Replace(tbEmpUnif(t), "'", "''") & "'"
			End If
		Next t
		sSql = sSql & ")"
		
		sSql = sSql & " AND parFilNroSequencial = 39"
		sSql = sSql & " ORDER BY parFilCodEmpresa, parFilNroFilial ASC"
		R.Close()
		R = Nothing
		
		R = CR77LibLogin.HSIS.BDConexao.Execute(sSql, , 0)
		
		If Not R.EOF Then
			' U is reset and reused as the shared index of tbEmp, tbFil and tbFilUni, so entry U
			' of each array describes the same branch row, in company-then-branch order.
			U = 0
			
			While Not R.EOF
				If Not IsDBNull(R.Fields("parFilConteudoParam").Value) Then
					If Trim(R.Fields("parFilConteudoParam").Value) <> "" Then
						' The unified company, whose branch parameter 39 names, is set on oModObj
						' before the branch-name lookup.
						CR77Lib.oModObj.CR_CodEmpresa = sCodEmpUnif
						sFilFantasia = CR77Lib.oModObj.CR_fGetNomeFilial(R.Fields("parFilConteudoParam").Value)
						
						' A single branch whose target is unknown aborts the whole build, with
						' that company and branch shown in the caption. Entries already stored in
						' the arrays are left in place.
						If Trim(sFilFantasia) = "" Then
							VBLibrary.VB6Methods.MsgBox6("Filial indicada pelo Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica ('" & R.Fields("parFilCodEmpresa").Value & "'-" & R.Fields("parFilNroFilial").Value & ")")
							fMontaProcUnif = -1
							GoTo Exit_PRINCIPAL
						End If
						
						U = U + 1
						ReDim Preserve tbEmp(U)
						ReDim Preserve tbFil(U)
						ReDim Preserve tbFilUni(U)
						tbEmp(U) = R.Fields("parFilCodEmpresa").Value
						tbFil(U) = R.Fields("parFilNroFilial").Value
						tbFilUni(U) = R.Fields("parFilConteudoParam").Value
					Else
						VBLibrary.VB6Methods.MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica ('" & R.Fields("parFilCodEmpresa").Value & "'-" & R.Fields("parFilNroFilial").Value & ")")
						fMontaProcUnif = -1
						GoTo Exit_PRINCIPAL
					End If
				Else
					VBLibrary.VB6Methods.MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica ('" & R.Fields("parFilCodEmpresa").Value & "'-" & R.Fields("parFilNroFilial").Value & ")")
					fMontaProcUnif = -1
					GoTo Exit_PRINCIPAL
				End If
				
				R.MoveNext()
			End While 
		Else
			VBLibrary.VB6Methods.MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica")
			fMontaProcUnif = -1
			GoTo Exit_PRINCIPAL
		End If
		
		fMontaProcUnif = 0
		
Exit_PRINCIPAL: 
		
		' Success, validation failure and error all pass through here, so R is closed only when it
		' has been assigned.
		If Not R Is Nothing Then
			R.Close()
		End If
		R = Nothing
		
		sSql = ""
		
		Exit Function
		
Err_Rotina: 
		Dim iResumo As Short
		' The shared error handler picks the recovery. 4 retries the failing statement, 5 skips
		' it, and any other answer returns -1 through the common exit.
		iResumo = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "MontaProcUnificado")
		Select Case iResumo
			Case 4 'GoTo PRINCIPAL
				Resume 
			Case 5 'Resume Next
				Resume Next
		End Select
		
		fMontaProcUnif = -1
		
		Resume Exit_PRINCIPAL
		
	End Function
End Class
