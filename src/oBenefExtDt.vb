Option Strict Off
Option Explicit On

''' <summary>
''' Record object for the BENEF_EXT_DETALHE rows of an external beneficiary: one value per month
''' and rubric. Callers set BD and TipoBanco, fill the key, call a method, then read Retorno: 0
''' done, 1 no row or end of rows, 2 error.
''' </summary>
Friend Class oBenefExtDt

    Private Const cChave As String = " WHERE bedCodEmpresa = ? AND bedAnoRef = ? AND bedNroFilial = ? AND bedCodRetencao = ? AND bedCodBenefExt = ?"
    Private Const cLanc As String = " AND bedMesRef = ? AND bedCodigoRubrica = ?"

    Private mvarDset As ADODB.Recordset

    Public Property BD As ADODB.Connection
    Public Property TipoBanco As Short = -1
    Public ReadOnly Property Retorno As Short
    ''' <summary>
    ''' For Exclui: True deletes every row of the beneficiary, False only the row of MesRef and
    ''' CodigoRubrica.
    ''' </summary>
    Public Property TotalSet As Boolean

    Public Property CodEmpresa As String = ""
    Public Property AnoRef As Short
    Public Property NroFilial As Short
    Public Property CodRetencao As String = ""
    Public Property CodBenefExt As Integer
    Public Property MesRef As Short
    Public Property CodigoRubrica As Short
    Public Property VALOR As Double

    ''' <summary>
    ''' Opens the rows of the beneficiary by month and rubric and loads the first; LeProximo
    ''' walks the rest.
    ''' </summary>
    Public Sub MontaSet()
        On Error GoTo Erro
        mvarDset = fExecuta("SELECT * FROM BENEF_EXT_DETALHE" & cChave & " ORDER BY bedMesRef, bedCodigoRubrica", False, False)
        sMoveDados()
        Exit Sub
Erro:
        CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: MontaSet")
        _Retorno = 2
    End Sub

    Public Sub LeProximo()
        On Error GoTo Erro
        mvarDset.MoveNext()
        sMoveDados()
        Exit Sub
Erro:
        _Retorno = 1
    End Sub

    Private Sub sMoveDados()
        If mvarDset.EOF Then
            _Retorno = 1
            Exit Sub
        End If
        MesRef = mvarDset.Fields("bedMesRef").Value
        CodigoRubrica = mvarDset.Fields("bedCodigoRubrica").Value
        VALOR = CR77Lib.oLib.CR_fFormataValor(mvarDset.Fields("bedValor").Value)
        _Retorno = 0
    End Sub

    ''' <summary>
    ''' Writes VALOR as the row of MesRef and CodigoRubrica, replacing the row already there.
    ''' </summary>
    Public Sub Salva()
        On Error GoTo Erro
        fExecuta("DELETE FROM BENEF_EXT_DETALHE" & cChave & cLanc, False, True)
        fExecuta("INSERT INTO BENEF_EXT_DETALHE (bedValor, bedCodEmpresa, bedAnoRef, bedNroFilial, bedCodRetencao, bedCodBenefExt, bedMesRef, bedCodigoRubrica) VALUES (?, ?, ?, ?, ?, ?, ?, ?)", True, True)
        _Retorno = 0
        Exit Sub
Erro:
        CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: Salva")
        _Retorno = 2
    End Sub

    Public Sub Exclui()
        On Error GoTo Erro
        fExecuta("DELETE FROM BENEF_EXT_DETALHE" & cChave & If(TotalSet, "", cLanc), False, Not TotalSet)
        _Retorno = 0
        Exit Sub
Erro:
        CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Método: Exclui")
        _Retorno = 2
    End Sub

    ''' <summary>
    ''' Runs pSql with VALOR (when pValor), the key, and MesRef and CodigoRubrica (when pLanc) as
    ''' its parameters.
    ''' </summary>
    Private Function fExecuta(ByVal pSql As String, ByVal pValor As Boolean, ByVal pLanc As Boolean) As ADODB.Recordset
        Dim cmd As New ADODB.Command
        cmd.ActiveConnection = BD
        cmd.CommandText = pSql
        If pValor Then CR77Lib.CR_sAddParam(cmd, VALOR)
        CR77Lib.CR_sAddParam(cmd, CodEmpresa, AnoRef, NroFilial, CodRetencao, CodBenefExt)
        If pLanc Then CR77Lib.CR_sAddParam(cmd, MesRef, CodigoRubrica)
        Return cmd.Execute()
    End Function

End Class
