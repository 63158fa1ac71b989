' Finds the contractual salary and role code for the person on the current dsetrat row and stores
' them in the shared salContrFF and cargoFF fields. fGetSalFichaFinanc builds one query against
' FICHAFINANC_HEADER, limited to headers whose validity start falls between dtInicio and the given
' end date. Without unified processing it filters by sCodEmp and the row's branch. With it, it
' filters by every company and branch pair mapped to that branch. The newest matching header
' supplies the values.
Partial Friend Class f77Rais2014
    Inherits VBLibrary.VB6Form

    Public WithEvents txEndCidade As VBLibrary.VB6TextBox
    Public WithEvents txEndBairro As VBLibrary.VB6TextBox
    Public WithEvents txEndComplem As VBLibrary.VB6TextBox
    Public WithEvents txEndNumero As VBLibrary.VB6TextBox
    Public WithEvents txEndRua As VBLibrary.VB6TextBox
    Public WithEvents frTpPess As VBLibrary.VB6Frame
    Public WithEvents txEmailResp As VBLibrary.VB6TextBox
    Public WithEvents txNomeResp As VBLibrary.VB6TextBox
    Public WithEvents txeEndCep As VBLibrary.VB6MaskEdBox
    Public WithEvents frCNPJ As VBLibrary.VB6Frame
    Public WithEvents lbCGC As VBLibrary.VB6Label
    Public WithEvents frCei As VBLibrary.VB6Frame
    Public WithEvents Label18 As VBLibrary.VB6Label
    Public WithEvents frCPF As VBLibrary.VB6Frame
    Public WithEvents Label5 As VBLibrary.VB6Label
    Public WithEvents txeDtNascResp As VBLibrary.VB6MaskEdBox
    Public WithEvents Label28 As VBLibrary.VB6Label
    Public WithEvents Label26 As VBLibrary.VB6Label
    Public WithEvents Label20 As VBLibrary.VB6Label
    Public WithEvents Label19 As VBLibrary.VB6Label
    Public WithEvents Label10 As VBLibrary.VB6Label
    Public WithEvents Label17 As VBLibrary.VB6Label
    Public WithEvents Label16 As VBLibrary.VB6Label
    Public WithEvents Label15 As VBLibrary.VB6Label
    Public WithEvents Label14 As VBLibrary.VB6Label
    Public WithEvents Label13 As VBLibrary.VB6Label
    Public WithEvents Label9 As VBLibrary.VB6Label
    Public WithEvents Label7 As VBLibrary.VB6Label
    Public WithEvents Label2 As VBLibrary.VB6Label
    Public WithEvents Label1 As VBLibrary.VB6Label
    Public WithEvents Label11 As VBLibrary.VB6Label
    Public WithEvents Shape3 As VBLibrary.VB6Shape

    Private Function fGetSalFichaFinanc(ByRef pdtFimPesq) As Short
        Dim rst As ADODB.Recordset
        Dim lErro As Short
        Dim i As Short, j As Short

        On Error GoTo Trata_Erro

        ' Reset first, so a query that finds nothing leaves 0 and an empty role code. Callers can
        ' tell that case apart only by these values, since found and not found both return False.
        salContrFF = 0
        cargoFF = ""

        Sql = "SELECT fihCodCargo, fihSalario"
        Sql = Sql & " FROM FICHAFINANC_HEADER"
        Sql = Sql & " WHERE fihCodPessoa = " & dsetrat.Fields("ratCodPessoa").Value
        If chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
            ' Single quotes are doubled so a company code cannot end the SQL literal early.
            Sql = Sql & " AND fihCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
            Sql = Sql & " AND fihNroFilial = " & dsetrat.Fields("ratNroFilial").Value
        Else
            ' j counts matching entries in the parallel arrays tbEmp, tbFil and tbFilUni, which
            ' are read with the same index up to the upper bound of tbEmp. For two matches,
            ' company A branch 1 and company B branch 2, the result is " AND ((fihCodEmpresa='A'
            ' AND fihNroFilial=1) OR (fihCodEmpresa='B' AND fihNroFilial=2))".
            j = 0
            For i = 1 To VBLibrary.VB6ArrayMethods.UBound6(tbEmp, 1)
                If tbFilUni(i) = dsetrat.Fields("ratNroFilial").Value Then
                    j = j + 1
                    If j = 1 Then
                        Sql = Sql & " AND ((fihCodEmpresa='" & Replace(tbEmp(i), "'", "''") & "'"
                        Sql = Sql & " AND fihNroFilial=" & tbFil(i) & ")"
                    Else
                        Sql = Sql & " OR (fihCodEmpresa='" & Replace(tbEmp(i), "'", "''") & "'"
                        Sql = Sql & " AND fihNroFilial=" & tbFil(i) & ")"
                    End If
                End If
            Next i
            ' With no mapped pair, a query would have no company filter. The user is warned
            ' instead, with a hint about movement histories when the row's origin is H. The
            ' function then returns True and skips the query.
            If j = 0 Then
                If Trim(dsetrat.Fields("ratOrigem").Value) = "H" Then
                    VBLibrary.VB6Methods.MsgBox6("Filial não consta como unificadora. Revise os Históricos de Movimentação! Filial: " & dsetrat.Fields("ratNroFilial").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value, MsgBoxStyle.Critical, "RAIS")
                Else
                    VBLibrary.VB6Methods.MsgBox6("Filial não consta como unificadora! Filial: " & dsetrat.Fields("ratNroFilial").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value, MsgBoxStyle.Critical, "RAIS")
                End If
                fGetSalFichaFinanc = True
                GoTo L_FechaArqGetSal
            End If
            ' Closes the outer parenthesis opened by the first match, so the OR group binds before
            ' the date filter.
            Sql = Sql & ")"
        End If
        Sql = Sql & " AND fihDtInicVigencia BETWEEN " & CR77Lib.oLib.CR_FormatData(dtInicio, CR77LibLogin.HSIS.BDClasse) & " AND " & CR77Lib.oLib.CR_FormatData(pdtFimPesq, CR77LibLogin.HSIS.BDClasse)
        ' Descending order puts the latest validity start first, with the latest payment date
        ' breaking ties, so only the first row is read.
        Sql = Sql & " ORDER BY fihDtInicVigencia DESC, fihDataPagto DESC"
        rst = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)
        If rst.EOF Then
            fGetSalFichaFinanc = False
        Else
            salContrFF = CR77Lib.oLib.CR_fFormataValor(rst.Fields("fihSalario").Value)
            cargoFF = rst.Fields("fihCodCargo").Value
            fGetSalFichaFinanc = False
        End If
L_FechaArqGetSal:
        ' rst is still Nothing when control jumps here from the unmapped-branch exit, before any
        ' query ran.
        If Not rst Is Nothing Then
            rst.Close()
        End If
        rst = Nothing
        ' Sql is shared state, so it is cleared after every exit through this label.
        Sql = ""
        Exit Function
Trata_Erro:
        lErro = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Sal. Contratual Ficha Financ. - Filial: " & dsetrat.Fields("ratNroFilial").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value)
        ' The handler's return code picks the path. 4 retries the failing statement, 5 continues
        ' after it, and any other code returns True through the cleanup.
        Select Case lErro
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGetSalFichaFinanc = True
        Resume L_FechaArqGetSal
    End Function
End Class
