' Deletes DIRF rows for a company, steps through an already open recordset, and releases that
' recordset. It shares the connection, recordset, schema prefix, key fields and the mvarRetorno
' status with the rest of the partial class. Exclui reports 0 on success and 2 on error. LeProximo
' reports 1 when no further row exists.
Option Strict Off
Option Explicit On

Imports CR77Lib.oErr

Partial Friend Class oDirf2011
	Implements IDisposable

	' Variáveis Locais a Classe
	
	
	
Public Sub FechaSetDirf()
	On Error Resume Next
	
	If Not mvarDset Is Nothing Then
		mvarDset.Close()
		mvarDset = Nothing
	End If
End Sub


Public Sub Exclui(ByVal pModo As Short)
	
	Dim sSQL As String

	On Error GoTo TrataErro

	'Monta SQL de Exclusão
	sSQL = "DELETE FROM " & mvarBDEsquema & "DIRF"
	sSQL = sSQL & " WHERE "
	sSQL = sSQL & " drfCodEmpresa ='" & Replace(mdrfCodEmpresa, "'", "''") & "'"
	' Mode 1 narrows the delete to one record by branch, retention code and identification. Any
	' other mode removes every DIRF row of the company.
	If pModo = 1 Then 'Registro
		sSQL = sSQL & " AND drfNroFilial = " & mdrfNroFilial
		sSQL = sSQL & " AND drfCodRetencao ='" & Replace(mdrfCodRetencao, "'", "''") & "'"
		sSQL = sSQL & " AND drfIdentificacao ='" & Replace(mdrfIdentificacao, "'", "''") & "'"
	End If
	
	mvarCn.Execute(sSQL)
	
	mvarRetorno = 0
	Exit Sub
	
TrataErro: 
	oErr.CR_TrataErros((Err.Number), (Err.Description), 0, "Método: Exclui")
	mvarRetorno = 2
	Exit Sub
End Sub

Public Sub LeProximo()
	On Error Resume Next
	' On Error Resume Next is active here, so a failing MoveNext does not reach an error handler.
	' Callers stop looping when mvarRetorno becomes 1.
	If mvarDset Is Nothing Then
		mvarRetorno = 1
	Else
		mvarDset.MoveNext()
		If mvarDset.EOF Then
			mvarRetorno = 1
		Else
			sMoveDados()
		End If
	End If
	
End Sub

Private Sub Class_Initialize_VB6()
	
End Sub

Private Sub Class_Terminate_VB6()
	On Error Resume Next
	
	If Not mvarDset Is Nothing Then
		mvarDset.Close()
	End If
	mvarDset = Nothing
	
End Sub

	Public Sub New()
		MyBase.New()
		mvarChaveExiste = False
		mvarBuscaChave = False
		mvarCn = Nothing
		mvarDset = Nothing
		mvarTipoBanco = - 1
		mvarBDEsquema = ""
		mdrfCodEmpresa = ""
		mdrfCodRetencao = ""
		mdrfIdentificacao = ""
		mdrfNomeBenef = ""
		mdrfOutrRendIsentosDenom = ""
		Class_Initialize_VB6()
	End Sub

#Region "IDisposable Support"

    ' IDisposable
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Protected Overridable Sub Dispose(disposing As Boolean)
        Class_Terminate_VB6()
    End Sub

#End Region

End Class
