' Looks up the most recent financial-record header for the person in the current dsetrat row, with
' a start date between dtInicio and pdtFimPesq, and stores its salary and job code in the
' form-level salContrFF and cargoFF. The query filters either on this form's company plus the
' row's branch, or, under unified processing, on every company/branch pair mapped to that branch.
' It returns 0 whether or not a row is found, and -1 when no pair matches or an error ends the
' call.
Imports VBLibrary
Imports VBLibrary.VB6Methods
Imports VBLibrary.VB6ArrayMethods

Partial Friend Class f77Rais2011
    Inherits VBLibrary.VB6Form

#Region "VBstuff generated"
#End Region


  '-------------------------------------------------------------------------------
  ' Mostra o salario contratual na data de fim da pesquisa - ratCodPessoa, ratNroFilial
  Private Function fGetSalFichaFinanc(ByRef pdtFimPesq As Object) As Short

    On Error GoTo TrataErro

    ' Inicia retorno
    salContrFF = 0
    ' Reset first so a call that finds no row leaves 0 and an empty job code, not the previous
    ' person's values.
    cargoFF = ""

    Dim rstLoc As ADODB.Recordset

    Sql = "SELECT fihCodCargo, fihSalario"
    Sql = Sql & " FROM FICHAFINANC_HEADER"
    Sql = Sql & " WHERE fihCodPessoa = " & dsetrat.Fields("ratCodPessoa").Value

    If Me.chkProcUnif.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
      Sql = Sql & " AND fihCodEmpresa = '" & Me.sCodEmp & "'"
      Sql = Sql & " AND fihNroFilial = " & dsetrat.Fields("ratNroFilial").Value
    Else
      Dim s As Short
      Dim lNroVezes As Short = 0
      For s = 1 To UBound6(tbEmp, 1)
#Disable Warning BC42016 ' Conversão de "Short" para "Object" em tipo de parâmetro.
        If Me.tbFilUni(s) = dsetrat.Fields("ratNroFilial").Value Then
#Enable Warning BC42016 ' Conversão de "Short" para "Object" em tipo de parâmetro.
          lNroVezes = lNroVezes + 1
          If lNroVezes = 1 Then
            Sql = Sql & " AND ((fihCodEmpresa='" & tbEmp(s) & "'"
            Sql = Sql & " AND fihNroFilial=" & CInt(tbFil(s)) & ")"
          Else
            Sql = Sql & " OR (fihCodEmpresa='" & tbEmp(s) & "'"
            Sql = Sql & " AND fihNroFilial=" & CInt(tbFil(s)) & ")"
          End If
        End If
      Next

      ' With no matching pair the query is never run and the caller gets -1.
      If lNroVezes = 0 Then
        If Trim(dsetrat.Fields("ratOrigem").Value) = "H" Then
          MsgBox6("Filial não consta como uni" & "ficadora. Revise os Hist" & "óricos de Movimentação! Filial: " & dsetrat.Fields("ratNroFilial").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value, MsgBoxStyle.Critical, "RAIS")
        Else
          MsgBox6("Filial não consta como uni" & "ficadora! Filial: " & dsetrat.Fields("ratNroFilial").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value, MsgBoxStyle.Critical, "RAIS")
        End If
        ' Código de erro...
        fGetSalFichaFinanc = -1
        GoTo ProcEnd
      Else
        Sql = Sql & ")"
      End If

    End If

#Disable Warning BC42016 ' Conversão de "Date" para "Object" em tipo de parâmetro.
        Sql = Sql & " AND fihDtInicVigencia BETWEEN " & oLib.CR_FormatData(dtInicio, HSIS.BDClasse) & " AND " & oLib.CR_FormatData(pdtFimPesq, HSIS.BDClasse)
#Enable Warning BC42016 ' Conversão de "Date" para "Object" em tipo de parâmetro.
    ' The newest start date, then the newest payment date, comes first, and only that first row is
    ' read.
    Sql = Sql & " ORDER BY fihDtInicVigencia DESC, fihDataPagto DESC" ' pegar o ultimo lancamento de contratacao do funcionario
    rstLoc = HSIS.BDConexao.Execute(Sql, , 0)
    If rstLoc.EOF Then
      fGetSalFichaFinanc = 0
    Else
      salContrFF = oLib.CR_fFormataValor(rstLoc.Fields("fihSalario").Value)
      cargoFF = rstLoc.Fields("fihCodCargo").Value
      fGetSalFichaFinanc = 0
    End If

ProcEnd:

    ' Fecha recordset
    If Not rstLoc Is Nothing Then rstLoc.Close()
    rstLoc = Nothing

    Sql = ""

    Exit Function

TrataErro:

    ' A handler result of 4 retries the failing statement and 5 skips it; any other result returns
    ' -1 through ProcEnd.
    Dim iRet As Short = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: " & "Sal. C" & "ontratual Ficha Financ. - " & "Filial: " & dsetrat.Fields("ratCodPessoa").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value)
    Select Case iRet
      Case 4
        Resume
      Case 5
        Resume Next
    End Select

    ' Código de erro...
    fGetSalFichaFinanc = -1

    Resume ProcEnd

  End Function

End Class
