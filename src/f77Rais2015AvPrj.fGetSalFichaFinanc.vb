' A form whose shown code looks up the most recent financial record header for the person in the
' current `dsetrat` row and stores its salary and job code in the shared fields `salContrFF` and
' `cargoFF`. The query's company and branch filter comes either from `sCodEmp` with the row's
' branch, or from every company/branch pair in the parallel arrays `tbEmp`, `tbFil` and `tbFilUni`
' that maps to that branch. Start and end dates bound the search, and errors go through `oErr`.
Partial Friend Class f77Rais2015AvPrj
    Inherits VBLibrary.VB6Form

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
    Public WithEvents Picture1 As VBLibrary.VB6PictureBox
    Public WithEvents lblTitulo As VBLibrary.VB6Label
    Public WithEvents Label96 As VBLibrary.VB6Label
    Public WithEvents PL1 As CRPLst80.PL
    Public WithEvents cmdRelEsp As VBLibrary.VB6CommandButton
    Public WithEvents CMDialog1_old As VBLibrary.VB6CommonDialog
    Public WithEvents cmdGeraRAIS As VBLibrary.VB6CommandButton
    Public WithEvents CRTBAR1 As CRToolBar80.CRTBAR
    Public WithEvents Frame2 As VBLibrary.VB6Frame
    Public WithEvents Label27 As VBLibrary.VB6Label
    Public WithEvents Frame11 As VBLibrary.VB6Frame
    Public WithEvents Label30 As VBLibrary.VB6Label
    Public WithEvents Label29 As VBLibrary.VB6Label
    Public WithEvents ShpEspelho As VBLibrary.VB6Shape
    Public WithEvents Shape3 As VBLibrary.VB6Shape

    ''' <summary>
    ''' Returns 0 whether or not a record is found, so callers must read `salContrFF` and `cargoFF`
    ''' to tell the cases apart. It returns -1 when the branch has no unification entry or an error
    ''' is not resumed. `pdtFimPesq` is the upper date bound.
    ''' </summary>
    Private Function fGetSalFichaFinanc(ByRef pdtFimPesq As Object) As Short
        ' -PESQUISAR FICHA FINANCEIRA
        'pesquisa ficha financ. e traz para unificação SAL CONTRATUAL , código do cargo
        ' função
        Dim RstFF As ADODB.Recordset

        On Error GoTo Trata_Erro

        ' Resetting first means an empty result leaves zero and an empty code, not values from the
        ' previous person.
        salContrFF = 0
        cargoFF = ""

        'pega a primeira ficha encontrada (ordenada por data na ficha - decrescente)
        'Depois por data de pagto (decrescente)
        Sql = "SELECT fihCodCargo, fihSalario"
        Sql = Sql & " FROM FICHAFINANC_HEADER"
        Sql = Sql & " WHERE fihCodPessoa = " & dsetrat!ratCodPessoa

        ' A value of 0 filters on the single current company and the row's own branch.
        If chkProcUnif.Value = 0 Then
            Sql = Sql & " AND fihCodEmpresa = '" & sCodEmp & "'"
            Sql = Sql & " AND fihNroFilial = " & dsetrat!ratNroFilial
        Else
            Dim iFil As Short = 0
            Dim i As Short

            ' Each index whose `tbFilUni` entry equals the row's branch adds its `tbEmp`/`tbFil`
            ' pair as an OR alternative. For example, matches at 2 and 5 give "AND ((emp2 AND
            ' fil2) OR (emp5 AND fil5))".
            For i = 1 To UBound(tbEmp)
                If tbFilUni(i) = dsetrat!ratNroFilial Then
                    iFil = iFil + 1
                    If iFil = 1 Then
                        Sql = Sql & " AND ((fihCodEmpresa='" & tbEmp(i) & "'"
                        Sql = Sql & " AND fihNroFilial=" & tbFil(i) & ")"
                    Else
                        Sql = Sql & " OR (fihCodEmpresa='" & tbEmp(i) & "'"
                        Sql = Sql & " AND fihNroFilial=" & tbFil(i) & ")"
                    End If
                End If
            Next i
            ' With no matching entry, the filter would be malformed. The person is reported
            ' instead, with a hint about movement histories when `ratOrigem` is "H", and -1 is
            ' returned without querying.
            If iFil = 0 Then
                If Trim(dsetrat!ratOrigem) = "H" Then
                    VBLibrary.VB6Methods.MsgBox6("Filial não consta como unificadora. Revise os Históricos de Movimentação! Filial: " & dsetrat!ratNroFilial & " Matr.: " & dsetrat!pesMatrExterna, MsgBoxStyle.Critical, "RAIS")
                Else
                    VBLibrary.VB6Methods.MsgBox6("Filial não consta como unificadora! Filial: " & dsetrat!ratNroFilial & " Matr.: " & dsetrat!pesMatrExterna, MsgBoxStyle.Critical, "RAIS")
                End If
                fGetSalFichaFinanc = -1
                GoTo Trata_Fim
            End If
            Sql = Sql & ")"
        End If
        ' BETWEEN includes both `dtInicio` and `pdtFimPesq`, formatted for the connection's
        ' database class.
        Sql = Sql & " AND fihDtInicVigencia BETWEEN " & oLib.CR_FormatData(dtInicio, HSIS.BDClasse) & " AND " & oLib.CR_FormatData(pdtFimPesq, HSIS.BDClasse)
        ' Sorting by latest start date, then latest payment date, makes the first row the one
        ' used. Later rows are ignored.
        Sql = Sql & " ORDER BY fihDtInicVigencia DESC, fihDataPagto DESC"

        Dim vSql As Object = Type.Missing
        RstFF = HSIS.BDConexao.Execute(Sql, vSql, 0)
        If RstFF.EOF Then
            fGetSalFichaFinanc = 0
        Else
            ' The salary passes through `CR_fFormataValor` before it is stored.
            salContrFF = oLib.CR_fFormataValor(RstFF!fihSalario)
            cargoFF = RstFF!fihCodCargo
            fGetSalFichaFinanc = 0
        End If

Trata_Fim:

        ' Every path, including errors after `Resume Trata_Fim`, ends here. The recordset is
        ' closed only if it was opened, and the shared `Sql` is cleared.
        If Not (RstFF Is Nothing) Then RstFF.Close()
        RstFF = Nothing
        Sql = ""
        Exit Function
Trata_Erro:
        ' A handler result of 4 retries the failing statement and 5 continues after it. Any other
        ' result returns -1 through the cleanup block.
        Dim ErrRes As Short = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Sal. Contratual Ficha Financ. - Filial: " & dsetrat!ratNroFilial & " Matr.: " & dsetrat!pesMatrExterna)
        Select Case ErrRes
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGetSalFichaFinanc = -1
        Resume Trata_Fim
    End Function

End Class
