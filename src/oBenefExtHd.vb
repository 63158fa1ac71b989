Option Strict Off
Option Explicit On

''' <summary>
''' Record object for one BENEF_EXT_HEADER row: an external beneficiary of a company, year, branch
''' and withholding code. Callers set BD and TipoBanco, fill the key, call a method, then read
''' Retorno: 0 done, 1 no row, 2 error.
''' </summary>
Friend Class oBenefExtHd

    Private Const cChave As String = " WHERE behCodEmpresa = ? AND behAnoRef = ? AND behNroFilial = ? AND behCodRetencao = ? AND behCodBenefExt = ?"

    Public Property BD As ADODB.Connection
    Public Property TipoBanco As Short = -1
    Public ReadOnly Property Retorno As Short

    Public Property CodEmpresa As String = ""
    Public Property AnoRef As Short
    Public Property NroFilial As Short
    Public Property CodRetencao As String = ""
    Public Property CodBenefExt As Integer
    Public Property NomeBenef As String = ""
    Public Property TipoPessoa As Short
    Public Property CGC As String = ""
    Public Property CPF As String = ""

    ''' <summary>
    ''' Reads the row of the key into NomeBenef, TipoPessoa, CGC and CPF.
    ''' </summary>
    Public Sub MontaSet()
        On Error GoTo Erro
        Dim rs As ADODB.Recordset = fExecuta("SELECT * FROM BENEF_EXT_HEADER" & cChave, False)
        If rs.EOF Then
            _Retorno = 1
        Else
            NomeBenef = rs.Fields("behNomeBenef").Value & ""
            TipoPessoa = Val(rs.Fields("behTipoPessoa").Value & "")
            CGC = rs.Fields("behCGC").Value & ""
            CPF = rs.Fields("behCPF").Value & ""
            _Retorno = 0
        End If
        rs.Close()
        Exit Sub
Erro:
        CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: MontaSet")
        _Retorno = 2
    End Sub

    ''' <summary>
    ''' pModo 1 inserts the row of the key, any other value updates it.
    ''' </summary>
    Public Sub Salva(ByVal pModo As Short)
        On Error GoTo Erro
        If pModo = 1 Then
            fExecuta("INSERT INTO BENEF_EXT_HEADER (behNomeBenef, behTipoPessoa, behCGC, behCPF, behCodEmpresa, behAnoRef, behNroFilial, behCodRetencao, behCodBenefExt) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?)", True)
        Else
            fExecuta("UPDATE BENEF_EXT_HEADER SET behNomeBenef = ?, behTipoPessoa = ?, behCGC = ?, behCPF = ?" & cChave, True)
        End If
        _Retorno = 0
        Exit Sub
Erro:
        CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: Salva")
        _Retorno = 2
    End Sub

    Public Sub Exclui()
        On Error GoTo Erro
        fExecuta("DELETE FROM BENEF_EXT_HEADER" & cChave, False)
        _Retorno = 0
        Exit Sub
Erro:
        CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: Exclui")
        _Retorno = 2
    End Sub

    ''' <summary>
    ''' Runs pSql with the data fields (when pDados) and then the key as its parameters.
    ''' </summary>
    Private Function fExecuta(ByVal pSql As String, ByVal pDados As Boolean) As ADODB.Recordset
        Dim cmd As New ADODB.Command
        cmd.ActiveConnection = BD
        cmd.CommandText = pSql
        If pDados Then CR77Lib.CR_sAddParam(cmd, NomeBenef, TipoPessoa, CGC, CPF)
        CR77Lib.CR_sAddParam(cmd, CodEmpresa, AnoRef, NroFilial, CodRetencao, CodBenefExt)
        Return cmd.Execute()
    End Function

End Class
