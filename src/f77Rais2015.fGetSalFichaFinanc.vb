' Looks up a person's contractual salary and job code from financial-record headers for the RAIS
' form, using the current row of dsetrat and the period from dtInicio to the given end date.
' Results go into salContrFF and cargoFF, not the return value. The Short result is True only when
' processing should stop after a message or an unhandled error. The shared Sql string is rebuilt
' here and cleared on exit.
Imports CR77Lib
Imports CR77LibLogin

Partial Friend Class f77Rais2015
    Inherits VBLibrary.VB6Form

    Public WithEvents txEndCidade As VBLibrary.VB6TextBox
    Public WithEvents txEndBairro As VBLibrary.VB6TextBox
    Public WithEvents txEndComplem As VBLibrary.VB6TextBox
    Public WithEvents txEndNumero As VBLibrary.VB6TextBox
    Public WithEvents txEndRua As VBLibrary.VB6TextBox
    Public WithEvents frTpPess As VBLibrary.VB6Frame
    Public WithEvents txEmailResp As VBLibrary.VB6TextBox
    Public WithEvents txNomeResp As VBLibrary.VB6TextBox
    Public WithEvents txeCodMunIBGE As VBLibrary.VB6MaskEdBox
    Public WithEvents txeEndCep As VBLibrary.VB6MaskEdBox
    Public WithEvents frCNPJ As VBLibrary.VB6Frame
    Public WithEvents txeCGC As VBLibrary.VB6MaskEdBox
    Public WithEvents lbCGC As VBLibrary.VB6Label
    Public WithEvents frCei As VBLibrary.VB6Frame
    Public WithEvents txeCEI As VBLibrary.VB6MaskEdBox
    Public WithEvents Label18 As VBLibrary.VB6Label
    Public WithEvents frCPF As VBLibrary.VB6Frame
    Public WithEvents txeCPF As VBLibrary.VB6MaskEdBox
    Public WithEvents Label5 As VBLibrary.VB6Label
    Public WithEvents txeCpfRespEntrega As VBLibrary.VB6MaskEdBox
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
    Public WithEvents CRTBAR1 As CRToolBar80.CRTBAR
    Public WithEvents lblEspelho As VBLibrary.VB6Label
    Public WithEvents ShpEspelho As VBLibrary.VB6Shape
    Public WithEvents Shape3 As VBLibrary.VB6Shape

    Private Function fGetSalFichaFinanc(ByRef pdtFimPesq) As Short
        On Error GoTo TrataErro
        Dim iResp, i, iFil As Short
        ' Both outputs are reset first, so a person with no matching header leaves salary 0 and an
        ' empty job code for the caller to test. The return value is False whether or not a row is
        ' found.
        salContrFF = 0
        cargoFF = ""

        '-> Selecionar salários contratuais das fichas financeiras ... 
        Sql = "SELECT fihCodCargo, fihSalario"
        Sql = Sql & " FROM FICHAFINANC_HEADER"
        Sql = Sql & " WHERE fihCodPessoa = " & dsetrat.Fields("ratCodPessoa").Value
        ' When unchecked, only the headers of sCodEmp and the row's branch are read.
        If chkProcUnif.Value = 0 Then
            Sql = Sql & " AND fihCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
            Sql = Sql & " AND fihNroFilial = " & dsetrat.Fields("ratNroFilial").Value
        Else
            iFil = 0
            ' tbEmp, tbFil and tbFilUni are read at the same index from 1 upward. Each entry whose
            ' unifying branch equals the row's branch adds one company/branch pair: the first
            ' opens a double parenthesis and later ones are joined by OR. For example, two matches
            ' give " AND ((fihCodEmpresa='A' AND fihNroFilial=1) OR (fihCodEmpresa='B' AND
            ' fihNroFilial=2))" once the closing parenthesis is added.
            For i = 1 To VBLibrary.VB6ArrayMethods.UBound6(tbEmp, 1)
                If tbFilUni(i) = dsetrat.Fields("ratNroFilial").Value Then
                    iFil = iFil + 1
                    If iFil = 1 Then
                        Sql = Sql & " AND ((fihCodEmpresa='" & Replace(tbEmp(i), "'", "''") & "'"
                        Sql = Sql & " AND fihNroFilial=" & tbFil(i) & ")"
                    Else
                        Sql = Sql & " OR (fihCodEmpresa='" & Replace(tbEmp(i), "'", "''") & "'"
                        Sql = Sql & " AND fihNroFilial=" & tbFil(i) & ")"
                    End If
                End If
            Next i
            ' No match means the branch is absent from the unification table. The wording differs
            ' for rows from movement history (origin H), and True tells the caller to stop. No
            ' recordset is opened on this path.
            If iFil = 0 Then
                If Trim(dsetrat.Fields("ratOrigem").Value) = "H" Then
                    VBLibrary.VB6Methods.MsgBox6("Filial não consta como unificadora. Revise os Históricos de Movimentação! Filial: " & dsetrat.Fields("ratNroFilial").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value, vbOKOnly + vbCritical, "RAIS")
                Else
                    VBLibrary.VB6Methods.MsgBox6("Filial não consta como unificadora! Filial: " & dsetrat.Fields("ratNroFilial").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value, vbOKOnly + vbCritical, "RAIS")
                End If
                fGetSalFichaFinanc = True
                GoTo Sai
            Else
                Sql = Sql & ")"
            End If
        End If
        ' Sorting by newest validity start, then newest payment date, puts the latest salary in
        ' the period first.
        Sql = Sql & " AND fihDtInicVigencia BETWEEN " & oLib.CR_FormatData(dtInicio, HSIS.BDClasse) & " AND " & oLib.CR_FormatData(pdtFimPesq, HSIS.BDClasse)
        Sql = Sql & " ORDER BY fihDtInicVigencia DESC, fihDataPagto DESC"
        Dim rstSalFF As ADODB.Recordset
        rstSalFF = HSIS.BDConexao.Execute(Sql, , 0)
        If rstSalFF.EOF Then
            fGetSalFichaFinanc = False
        Else
            ' Only the first row is read.
            salContrFF = oLib.CR_fFormataValor(rstSalFF.Fields("fihSalario").Value)
            cargoFF = rstSalFF.Fields("fihCodCargo").Value
            fGetSalFichaFinanc = False
        End If
Sai:
        ' This cleanup runs on normal exit, on the early exit and after error handling, so the
        ' recordset may still be Nothing here.
        If Not rstSalFF Is Nothing Then
            rstSalFF.Close()
        End If
        rstSalFF = Nothing
        Sql = ""
        Exit Function
TrataErro:
        ' The handler's answer decides the flow: 4 retries the failing statement, 5 skips it, and
        ' anything else returns True and cleans up through Sai.
        iResp = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Sal. Contratual Ficha Financ. - Filial: " & dsetrat.Fields("ratNroFilial").Value & " Matr.: " & dsetrat.Fields("pesMatrExterna").Value)
        Select Case iResp
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGetSalFichaFinanc = True
        Resume Sai

    End Function
End Class
