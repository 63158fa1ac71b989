' Form class for RAIS generation that holds the screen controls and a routine to look up the
' contract salary and job code recorded in the financial-sheet header for the employee on the
' current row of dsetrat. The routine first resets the shared salContrFF and cargoFF fields. It
' then builds a SQL filter by person, by company and branch, and by effective date from dtInicio
' to the given end date. The company and branch part is either the single selected company or
' every unified company/branch pair mapped to the row's branch. The newest matching row's values
' are left in the two shared fields, and the routine returns 0 when it finishes (row found or not)
' or -1 when the branch has no unification entry or an error is not resumed.
Partial Friend Class f77Rais2012
    Inherits VBLibrary.VB6Form

    Public WithEvents Label9 As VBLibrary.VB6Label
    Public WithEvents Label13 As VBLibrary.VB6Label
    Public WithEvents Label16 As VBLibrary.VB6Label
    Public WithEvents Label17 As VBLibrary.VB6Label
    Public WithEvents Label10 As VBLibrary.VB6Label
    Public WithEvents Label19 As VBLibrary.VB6Label
    Public WithEvents Label20 As VBLibrary.VB6Label
    Public WithEvents Label26 As VBLibrary.VB6Label
    Public WithEvents Label28 As VBLibrary.VB6Label
    Public WithEvents txeDtNascResp As VBLibrary.VB6MaskEdBox
    Public WithEvents txeCpfRespEntrega As VBLibrary.VB6MaskEdBox
    Public WithEvents frCPF As VBLibrary.VB6Frame
    Public WithEvents txeCPF As VBLibrary.VB6MaskEdBox
    Public WithEvents Label5 As VBLibrary.VB6Label
    Public WithEvents frCei As VBLibrary.VB6Frame
    Public WithEvents txeCEI As VBLibrary.VB6MaskEdBox
    Public WithEvents Label18 As VBLibrary.VB6Label
    Public WithEvents frCNPJ As VBLibrary.VB6Frame
    Public WithEvents txeCGC As VBLibrary.VB6MaskEdBox
    Public WithEvents lbCGC As VBLibrary.VB6Label
    Public WithEvents txeEndCep As VBLibrary.VB6MaskEdBox
    Public WithEvents txeCodMunIBGE As VBLibrary.VB6MaskEdBox
    Public WithEvents txNomeResp As VBLibrary.VB6TextBox
    Public WithEvents txEmailResp As VBLibrary.VB6TextBox
    Public WithEvents frTpPess As VBLibrary.VB6Frame
    Public WithEvents txEndRua As VBLibrary.VB6TextBox
    Public WithEvents txEndNumero As VBLibrary.VB6TextBox
    Public WithEvents txEndComplem As VBLibrary.VB6TextBox
    Public WithEvents txEndBairro As VBLibrary.VB6TextBox
    Public WithEvents txEndCidade As VBLibrary.VB6TextBox
    Public WithEvents txEndEstado As VBLibrary.VB6TextBox
    Public WithEvents txTelefone As VBLibrary.VB6TextBox
    Public WithEvents CRTBAR1 As CRToolBar80.CRTBAR
    Public WithEvents lblEspelho As VBLibrary.VB6Label
    Public WithEvents ShpEspelho As VBLibrary.VB6Shape
    Public WithEvents Shape3 As VBLibrary.VB6Shape

#Region "FUNÇÕES E/OU PROCEDIMENTOS"
    Private Function fGetSalFichaFinanc(ByRef pdtFimPesq As Object) As Short

        On Error GoTo Trata_Erro
        ' The reset matters because a caller reading these fields after a no-row result gets 0 and
        ' an empty code instead of the previous employee's values.
        salContrFF = 0
        cargoFF = ""

        Sql = "SELECT fihCodCargo, fihSalario"
        Sql = Sql & " FROM FICHAFINANC_HEADER"
        Sql = Sql & " WHERE fihCodPessoa = " & dsetrat.Fields("ratCodPessoa").Value

        'Se Empresa não Unificada
        If chkProcUnif.Value = 0 Then

            ' In single-company mode, the company code has its quotes doubled to fit inside the
            ' SQL literal, and the branch comes from the current row.
            Sql = Sql & " AND fihCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
            Sql = Sql & " AND fihNroFilial = " & dsetrat.Fields("ratNroFilial").Value
        Else
            'Se Empresa Unificada
            Dim k As Short
            Dim w As Short
            w = 0
            ' The tbEmp, tbFil and tbFilUni arrays are read in parallel by the same index k,
            ' starting at 1, and w counts how many pairs belong to the row's branch.
            For k = 1 To VBLibrary.VB6ArrayMethods.UBound6(tbEmp, 1)
                If tbFilUni(k) = dsetrat.Fields("ratNroFilial").Value Then
                    w = w + 1
                    ' The first match opens an outer parenthesis, later matches add OR terms, and
                    ' the closing parenthesis is added after the loop. For example, matches (A,1)
                    ' and (B,2) give " AND ((fihCodEmpresa='A' AND fihNroFilial=1) OR
                    ' (fihCodEmpresa='B' AND fihNroFilial=2))".
                    If w = 1 Then
                        Sql = Sql & " AND ((fihCodEmpresa='" & Replace(tbEmp(k), "'", "''") & "'"
                        Sql = Sql & " AND fihNroFilial=" & tbFil(k) & ")"
                    Else
                        Sql = Sql & " OR (fihCodEmpresa='" & Replace(tbEmp(k), "'", "''") & "'"
                        Sql = Sql & " AND fihNroFilial=" & tbFil(k) & ")"
                    End If
                End If
            Next

            ' When no pair maps to this branch, the message wording depends on whether ratOrigem
            ' is "H", and -1 is returned before any query runs, so the recordset is still Nothing
            ' at cleanup.
            If w = 0 Then
                If Trim(dsetrat.Fields("ratOrigem").Value) = "H" Then
                    VBLibrary.VB6Methods.MsgBox6("Filial não consta como unificadora. Revise os Históricos de Movimentação! Filial: " & dsetrat.Fields("ratNroFilial").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value, MsgBoxStyle.Critical, "RAIS")
                Else
                    VBLibrary.VB6Methods.MsgBox6("Filial não consta como unificadora! Filial: " & dsetrat.Fields("ratNroFilial").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value, MsgBoxStyle.Critical, "RAIS")
                End If
                fGetSalFichaFinanc = -1
                GoTo Final
            Else
                Sql = Sql & ")"
            End If

        End If


        Sql = Sql & " AND fihDtInicVigencia BETWEEN " & CR77Lib.oLib.CR_FormatData(dtInicio, CR77LibLogin.HSIS.BDClasse) & " AND " & CR77Lib.oLib.CR_FormatData(pdtFimPesq, CR77LibLogin.HSIS.BDClasse)
        ' Rows are sorted by newest effective date, then newest payment date, so the first row
        ' read is the one used.
        Sql = Sql & " ORDER BY fihDtInicVigencia DESC, fihDataPagto DESC"

        Dim dsetFichaFinanc As ADODB.Recordset
        dsetFichaFinanc = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)

        ' An empty result is not treated as a failure: it returns 0 and keeps the reset values.
        If dsetFichaFinanc.EOF Then
            fGetSalFichaFinanc = 0
        Else

            ' Only the first row is read, and the salary passes through CR_fFormataValor before it
            ' is stored.
            salContrFF = CR77Lib.oLib.CR_fFormataValor(dsetFichaFinanc.Fields("fihSalario").Value)
            cargoFF = dsetFichaFinanc.Fields("fihCodCargo").Value
            fGetSalFichaFinanc = 0

        End If

' This is the shared exit for success, the no-unification case and unresumed errors; it closes the
' recordset and clears Sql.
Final:
        If Not dsetFichaFinanc Is Nothing Then dsetFichaFinanc.Close()
        dsetFichaFinanc = Nothing
        Sql = ""

        Exit Function
Trata_Erro:
        Dim lIntResultado As Short
        lIntResultado = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Sal. Contratual Ficha Financ. - Filial: " & dsetrat.Fields("ratNroFilial").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value)
        ' The CR_TrataErros result selects the recovery: 4 re-runs the failing statement, 5
        ' continues after it, and any other value returns -1 through cleanup.
        Select Case lIntResultado
            Case 4 ' Retorna
                Resume
            Case 5 ' Continua
                Resume Next
        End Select
        fGetSalFichaFinanc = -1
        Resume Final


    End Function
#End Region
End Class
