' Looks up the contractual salary and job code of the employee at the current row of dsetrat in
' FICHAFINANC_HEADER, as part of RAIS generation. fGetSalFichaFinanc reads shared form state
' (dsetrat, sCodEmp, dtInicio, chkProcUnif and the parallel arrays tbEmp, tbFil and tbFilUni). It
' writes its results into the shared salContrFF and cargoFF, resetting them first so that a caller
' sees zero and an empty code when nothing matches. The shared Sql string is built up step by step
' and cleared at saidaProc.
Imports VBLibrary
Imports VB = Microsoft.VisualBasic

Partial Friend Class f76Rais2009
	Inherits VB6Form
#Region "Windows Form Designer generated code "
	Public WithEvents txEndCidade As VB6TextBox
	Public WithEvents txEndBairro As VB6TextBox
	Public WithEvents txEndComplem As VB6TextBox
	Public WithEvents txEndNumero As VB6TextBox
	Public WithEvents txEndRua As VB6TextBox
	Public WithEvents frTpPess As VB6Frame
	Public WithEvents txEmailResp As VB6TextBox
	Public WithEvents txNomeResp As VB6TextBox
	Public WithEvents txeCodMunIBGE As VB6MaskEdBox
	Public WithEvents txeEndCep As VB6MaskEdBox
	Public WithEvents frCNPJ As VB6Frame
	Public WithEvents txeCGC As VB6MaskEdBox
	Public WithEvents lbCGC As VB6Label
	Public WithEvents frCei As VB6Frame
	Public WithEvents txeCEI As VB6MaskEdBox
	Public WithEvents Label18 As VB6Label
	Public WithEvents frCPF As VB6Frame
	Public WithEvents txeCPF As VB6MaskEdBox
	Public WithEvents Label5 As VB6Label
	Public WithEvents txeCpfRespEntrega As VB6MaskEdBox
	Public WithEvents txeDtNascResp As VB6MaskEdBox
	Public WithEvents Label28 As VB6Label
	Public WithEvents Label26 As VB6Label
	Public WithEvents Label20 As VB6Label
	Public WithEvents Label19 As VB6Label
	Public WithEvents Label10 As VB6Label
	Public WithEvents Label17 As VB6Label
	Public WithEvents Label16 As VB6Label
	Public WithEvents Label15 As VB6Label
	Public WithEvents Label14 As VB6Label
	Public WithEvents Label13 As VB6Label
	Public WithEvents Label9 As VB6Label
	Public WithEvents Label7 As VB6Label
	Public WithEvents Label2 As VB6Label
	Public WithEvents Label1 As VB6Label
	Public WithEvents Label11 As VB6Label
	Public WithEvents CRTBAR1 As CRToolBar80.CRTBAR
	Public WithEvents lblEspelho As VB6Label
	Public WithEvents ShpEspelho As VB6Shape
	Public WithEvents Shape3 As VB6Shape
#End Region 
#Region "VB6 Form Code"

    ''' <summary>
    ''' Returns -1 when the branch has no unifying entry, or on an error that CR_TrataErros does not
    ''' answer with 4. Otherwise it returns CheckState.Unchecked whether or not a row was found, so
    ''' callers tell those cases apart through salContrFF and cargoFF. pdtFimPesq is the upper bound
    ''' of the validity-date range and dtInicio the lower one.
    ''' </summary>
    Private Function fGetSalFichaFinanc(ByRef pdtFimPesq As Object) As Short
        Dim dset As ADODB.Recordset
        On Error GoTo errfGetSalFichaFinanc

        ' Reset before querying so that a value from the previous employee never survives a no-row
        ' result.
        salContrFF = 0
        cargoFF = ""

        Sql = "SELECT fihCodCargo, fihSalario"
        Sql = Sql & " FROM FICHAFINANC_HEADER"
        'UPGRADE_WARNING: Não foi possível resolver a propriedade padrão do objeto dsetrat(). Clique aqui para obter mais informações: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        Sql = Sql & " WHERE fihCodPessoa = " & dsetrat("ratCodPessoa").Value
        ' When unchecked, only the current company sCodEmp and the row's own branch are searched;
        ' single quotes in the company code are doubled for the SQL literal.
        If chkProcUnif.Value = System.Windows.Forms.CheckState.Unchecked Then
            Sql = Sql & " AND fihCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
            'UPGRADE_WARNING: Não foi possível resolver a propriedade padrão do objeto dsetrat(). Clique aqui para obter mais informações: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            Sql = Sql & " AND fihNroFilial = " & dsetrat("ratNroFilial").Value
        Else
            Dim iFil As Short
            Dim iQtFil As Short
            iQtFil = 0

            ' Scans from index 1 to UBound(tbEmp), so tbFilUni and tbFil must be at least that
            ' long. Each entry whose unifying branch equals the row's branch adds one
            ' company/branch pair. Example: tbFilUni(1..3) = 3,7,3 with branch 3 yields " AND
            ' ((fihCodEmpresa='A' AND fihNroFilial=1) OR (fihCodEmpresa='C' AND fihNroFilial=5))"
            ' once the outer parenthesis is closed.
            For iFil = 1 To UBound(tbEmp)
                'UPGRADE_WARNING: Não foi possível resolver a propriedade padrão do objeto dsetrat(). Clique aqui para obter mais informações: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                If tbFilUni(iFil) = dsetrat("ratNroFilial").Value Then
                    iQtFil = iQtFil + 1
                    ' The first match opens the outer parenthesis that is closed after the loop;
                    ' later matches are joined with OR inside it.
                    If iQtFil = 1 Then
                        Sql = Sql & " AND ((fihCodEmpresa='" & Replace(tbEmp(iFil), "'", "''") & "'"
                        Sql = Sql & " AND fihNroFilial=" & tbFil(iFil) & ")"
                    Else
                        Sql = Sql & " OR (fihCodEmpresa='" & Replace(tbEmp(iFil), "'", "''") & "'"
                        Sql = Sql & " AND fihNroFilial=" & tbFil(iFil) & ")"
                    End If
                End If
            Next iFil
            ' With no matching pair the query would carry no company or branch filter at all, so
            ' the employee is reported and the function returns instead. The message differs when
            ' ratOrigem begins with H.
            If iQtFil = 0 Then
                'UPGRADE_WARNING: Não foi possível resolver a propriedade padrão do objeto dsetrat(). Clique aqui para obter mais informações: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                If VB.Left(Trim(dsetrat("ratOrigem").Value), 1) = "H" Then
                    'UPGRADE_WARNING: Não foi possível resolver a propriedade padrão do objeto dsetrat(). Clique aqui para obter mais informações: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    VB6Methods.MsgBox6("Filial não consta como unificadora. Revise os Históricos de Movimentação! Filial: " & dsetrat("ratNroFilial").Value & " Matr.: " & dsetrat("pesMatrExterna").Value, MsgBoxStyle.Critical, "RAIS")
                Else
                    'UPGRADE_WARNING: Não foi possível resolver a propriedade padrão do objeto dsetrat(). Clique aqui para obter mais informações: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    VB6Methods.MsgBox6("Filial não consta como unificadora! Filial: " & dsetrat("ratNroFilial").Value & " Matr.: " & dsetrat("pesMatrExterna").Value, MsgBoxStyle.Critical, "RAIS")
                End If
                fGetSalFichaFinanc = -1
                GoTo saidaProc
            Else
                Sql = Sql & ")"
            End If
        End If
        ' Dates are formatted by CR_FormatData for the connection's database class; BETWEEN
        ' includes both ends of the range.
        Sql = Sql & " AND fihDtInicVigencia BETWEEN " & CR77Lib.oLib.CR_FormatData(dtInicio, CR77LibLogin.HSIS.BDClasse) & " AND " & CR77Lib.oLib.CR_FormatData(pdtFimPesq, CR77LibLogin.HSIS.BDClasse)
        ' Orders by newest validity date, with ties broken by latest payment date, so reading only
        ' the first row gives the most recent record.
        Sql = Sql & " ORDER BY fihDtInicVigencia DESC, fihDataPagto DESC"
        dset = CR77LibLogin.HSIS.BDConexao.Execute(Sql)
        If dset.EOF Then
            fGetSalFichaFinanc = System.Windows.Forms.CheckState.Unchecked
        Else
            salContrFF = CR77Lib.oLib.CR_fFormataValor(dset("fihSalario").Value)
            cargoFF = dset("fihCodCargo").Value
            fGetSalFichaFinanc = System.Windows.Forms.CheckState.Unchecked
        End If

saidaProc:
        ' State 1 is the open state. dset is still Nothing when leaving through the no-match exit
        ' or after an error raised before Execute.
        If Not dset Is Nothing Then
            If dset.State = 1 Then dset.Close()
        End If
        dset = Nothing
        Sql = ""

        Exit Function
errfGetSalFichaFinanc:
        Dim erro As Short
        ' The context text reads dsetrat again to name the branch and registration in the error
        ' report.
        erro = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Sal. Contratual Ficha Financ. - Filial: " & dsetrat("ratNroFilial").Value & " Matr.: " & dsetrat("pesMatrExterna").Value)
        Select Case erro
            ' Answer 4 resumes at the statement after the failing one; any other answer, 5
            ' included, falls through to return -1 and clean up.
            Case 4 'Continuar
                Resume Next
            Case 5 'Mensagem
        End Select

        fGetSalFichaFinanc = -1
        Resume saidaProc
    End Function
#End Region 
End Class
