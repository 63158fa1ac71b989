' Counts DIRF rows for the held company code, and, unless the total flag is set, also for branch,
' retention code and identification, returning 0 when the database type is unset or an error
' occurs.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VBLibrary

Partial Friend Class oDirf2011

    Public Function CalcNroRegs() As Integer
        Dim rs As Recordset
        Dim sSQL As String
        sSQL = ""
        If mvarTipoBanco = -1 Then
            VB6Methods.MsgBox6("oDirf:Tipo do Banco de Dados não informado!", MsgBoxStyle.Critical, "Método: CalcNroRegs")
            Exit Function
        End If
        On Error GoTo Trata_Erro
        sSQL = "SELECT Count(*) as C FROM " & mvarBDEsquema & "DIRF"
        If mdrfCodEmpresa <> "000" Then
            sSQL = sSQL & " WHERE "
            sSQL = sSQL & " drfCodEmpresa ='" & Replace(mdrfCodEmpresa, "'", "''") & "'"
        End If
        If Not mvarTotalSet Then
            ' Company code "000" adds no company clause, so this clause must open the WHERE
            ' itself.
            sSQL = sSQL & IIf(mdrfCodEmpresa <> "000", " AND ", " WHERE ") & "drfNroFilial = " & mdrfNroFilial
            sSQL = sSQL & " AND drfCodRetencao ='" & Replace(mdrfCodRetencao, "'", "''") & "'"
            sSQL = sSQL & " AND drfIdentificacao ='" & Replace(mdrfIdentificacao, "'", "''") & "'"
        End If
        rs = mvarCn.Execute(sSQL)

        If rs.EOF Then
            CalcNroRegs = 0
        Else
            ' Prefixing "0" turns a Null count into "0"; a count of 7 becomes "07", which converts
            ' implicitly to 7.
            CalcNroRegs = 0 & rs.Fields("c").Value
        End If

Trata_Saida:
        If Not rs Is Nothing Then rs.Close()
        rs = Nothing
        Exit Function
Trata_Erro:
        ' Errors return 0 and still pass through Trata_Saida, so the recordset is closed.
        CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: CalcNroRegs")
        CalcNroRegs = 0
        GoTo Trata_Saida

    End Function

End Class
