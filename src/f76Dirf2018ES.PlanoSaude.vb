' Builds the pipe-delimited DIRF records for a private health-plan section: an operator record
' (OPSE), a holder record (TPSE) and dependent records (DTPSE), each passed to fGravaDirf.
' Beneficiary data comes from the shared array vtRegBenef, with element 1 as the holder and
' elements 2 onward as dependents. Each generator rebuilds the shared RegDirf01Tx from scratch
' before writing it. After each holder or dependent record is written, fBuscaReembolsos is called
' with that beneficiary's data. The functions return 0 on success and -1 when a write fails or an
' error is not resumed.
Partial Friend Class f76Dirf2018ES
	Inherits VBLibrary.VB6Form

    Public WithEvents Label9 As VBLibrary.VB6Label
    Public WithEvents Label8 As VBLibrary.VB6Label
    Public WithEvents Label6 As VBLibrary.VB6Label
    Public WithEvents Label7 As VBLibrary.VB6Label
    Public WithEvents Label5 As VBLibrary.VB6Label
    Public WithEvents Label4 As VBLibrary.VB6Label
    Public WithEvents txFax As VBLibrary.VB6TextBox
    Public WithEvents txTel As VBLibrary.VB6TextBox
    Public WithEvents SSTab1_TabPage4 As System.Windows.Forms.TabPage
    Public WithEvents Frame6 As VBLibrary.VB6Frame
    Public WithEvents Label10 As VBLibrary.VB6Label
    Public WithEvents Label11 As VBLibrary.VB6Label
    Public WithEvents Frame4 As VBLibrary.VB6Frame
    Public WithEvents Label14 As VBLibrary.VB6Label
    Public WithEvents CMDialog1_old As VBLibrary.VB6CommonDialog
    Public WithEvents cmdRelEsp As VBLibrary.VB6CommandButton
    Public WithEvents cmdGera As VBLibrary.VB6CommandButton
    Public WithEvents CRTBAR1 As CRToolBar80.CRTBAR
    Public WithEvents PL1 As CRPLst80.PL
    Public WithEvents Label15 As VBLibrary.VB6Label
    Public WithEvents cmdComprovPJ As VBLibrary.VB6CommandButton
    Public WithEvents chkTratamOutrRendIsentos As VBLibrary.VB6CheckBox

    Private Function fGeraRegBenefAssMed() As Short

        Dim wPilhaCPF As New Stack(Of Integer)
        Dim sValor As String
        Dim i As Short
        Dim j As Short
        Dim iret As Short
        Dim wPassada As Short

        On Error GoTo GeraRegBenefPlanoPriv_Err

        ' The mask gives 11 integer digits, a separator and 2 decimals, so keeping the first 11
        ' and last 2 characters drops the separator whatever it is: 1234.5 becomes 0000000123450
        ' before fFmtVlr13x2.
        sValor = Microsoft.VisualBasic.Left(VBLibrary.VB6Methods.Format6(vtRegBenef(1).Valor, "00000000000.00", 0, 0), 11) & Microsoft.VisualBasic.Right(VBLibrary.VB6Methods.Format6(vtRegBenef(1).Valor, "00000000000.00", 0, 0), 2)
        sValor = fFmtVlr13x2(sValor)

        RegDirf01Tx = "TPSE|"
        RegDirf01Tx = RegDirf01Tx & vtRegBenef(1).CPF & "|"
        RegDirf01Tx = RegDirf01Tx & fElimEsp(vtRegBenef(1).Nome) & "|"
        RegDirf01Tx = RegDirf01Tx & sValor & "|"

        ' A failed holder write returns -1 before any dependent is written.
        j = fGravaDirf(RegDirf01Tx)

        If j = -1 Then
            fGeraRegBenefAssMed = -1
            Exit Function
        End If

        ' Buscar Reembolso de Titular
        j = fBuscaReembolsos(1, CStr(vtRegBenef(1).PrestadorCNPJ), CStr(vtRegBenef(1).CPFTitular), CStr(vtRegBenef(1).CPF), vtRegBenef(1).Nome, CStr(vtRegBenef(1).DataNasc))

        ' Two passes put every dependent with a blank (trimmed) CPF ahead of those with a CPF,
        ' whatever the array order: with a CPF at index 2 and a blank one at 3, index 3 is written
        ' first.
        For wPassada = 1 To 2

            ' Index 1 is the holder, so with no dependents (upper bound 1) neither pass writes
            ' anything.
            For i = 2 To VBLibrary.VB6ArrayMethods.UBound6(vtRegBenef, 1)

                If wPassada = 1 And Trim(vtRegBenef(i).CPF) = "" Then 'primeiro dependentes s/ CPF (nihil obstat)

                    If GeraDependente(sValor, i, j) = -1 Then
                        fGeraRegBenefAssMed = -1
                        Exit Function
                    Else
                        ' Skips the second test, which cannot match in pass 1 anyway.
                        Continue For
                    End If

                End If

                If wPassada = 2 And Trim(vtRegBenef(i).CPF) <> "" Then 'após os dependentes s/ CPF (nihil obstat)

                    If GeraDependente(sValor, i, j) = -1 Then
                        fGeraRegBenefAssMed = -1
                        Exit Function
                    End If

                End If

            Next i

        Next

        fGeraRegBenefAssMed = 0
        Exit Function

GeraRegBenefPlanoPriv_Err:

        ' CR_TrataErros picks the outcome: 4 retries the failing statement, 5 continues after it,
        ' and any other value returns -1.
        iret = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Inf. Beneficiários Plano Privado Ass. Médica")

        Select Case iret
            Case 4
                Resume
            Case 5
                Resume Next
        End Select

        fGeraRegBenefAssMed = -1

    End Function

    ''' <summary>
    ''' sValor and RsFun are ByRef, so the caller's sValor and j are overwritten. The result is -1
    ''' only when the write fails; the reimbursement result is left in RsFun without being checked
    ''' here.
    ''' </summary>
    Private Function GeraDependente(ByRef sValor As String, ByRef i As Short, ByRef RsFun As Short) As Short

        RegDirf01Tx = "DTPSE|"
        RegDirf01Tx = RegDirf01Tx & vtRegBenef(i).CPF & "|"

        ' An invalid or missing birth date leaves the field empty. A valid one is written as year
        ' plus zero-padded month and day, for example 5 March 2010 as 20100305.
        If Not VBLibrary.VB6Methods.IsDate6(vtRegBenef(i).DataNasc) Then
            RegDirf01Tx = RegDirf01Tx & "|"
        Else
            RegDirf01Tx = [RegDirf01Tx] & Year(CDate(vtRegBenef(i).DataNasc)) & VBLibrary.VB6Methods.Format6(Month(CDate(vtRegBenef(i).DataNasc)), "0#", 0, 0) & VBLibrary.VB6Methods.Format6(Day(CDate(vtRegBenef(i).DataNasc)), "0#", 0, 0)
            RegDirf01Tx = RegDirf01Tx & "|"
        End If

        RegDirf01Tx = RegDirf01Tx & fElimEsp(vtRegBenef(i).Nome) & "|"
        ' The dependency relation is written as stored, without formatting.
        RegDirf01Tx = RegDirf01Tx & vtRegBenef(i).RelDepend & "|"

        sValor = Microsoft.VisualBasic.Left(VBLibrary.VB6Methods.Format6(vtRegBenef(i).Valor, "00000000000.00", 0, 0), 11) & Microsoft.VisualBasic.Right(VBLibrary.VB6Methods.Format6(vtRegBenef(i).Valor, "00000000000.00", 0, 0), 2)
        sValor = fFmtVlr13x2(sValor)

        RegDirf01Tx = RegDirf01Tx & sValor & "|"

        RsFun = fGravaDirf(RegDirf01Tx)

        If RsFun = -1 Then
            GeraDependente = -1
            Exit Function
        End If

        ' Buscar Reembolso de Dependentes
        RsFun = fBuscaReembolsos(2, CStr(vtRegBenef(i).PrestadorCNPJ), CStr(vtRegBenef(i).CPFTitular), CStr(vtRegBenef(i).CPF), vtRegBenef(i).Nome, CStr(vtRegBenef(i).DataNasc))

        GeraDependente = 0

    End Function

    ''' <summary>
    ''' The operator CNPJ comes from the current row of dsethea. The supplier name and ANS
    ''' registration are looked up by pCodFornecedor.
    ''' </summary>
    Private Function fGeraRegInfOperPlanoPrivAssMed(ByVal pCodFornecedor As String) As Short

        On Error GoTo GeraOperPlanoPriv_Err
        RegDirf01Tx = "OPSE|"
        RegDirf01Tx = RegDirf01Tx & dsethea.Fields("prsCGCCompleto").Value & "|"

        ' When P_EmpPrest is not "000", both lookups use sCodEmp; otherwise they use "000" itself.
        If P_EmpPrest <> "000" Then
            RegDirf01Tx = [RegDirf01Tx] & oModObj.CR_fGetNomeFornecedor(sCodEmp, pCodFornecedor) & "|"
        Else
            RegDirf01Tx = [RegDirf01Tx] & oModObj.CR_fGetNomeFornecedor(P_EmpPrest, pCodFornecedor) & "|"
        End If

        If P_EmpPrest <> "000" Then
            RegDirf01Tx = [RegDirf01Tx] & oModObj.CR_fGetRegistroANSFornecedor(sCodEmp, pCodFornecedor) & "|"
        Else
            RegDirf01Tx = [RegDirf01Tx] & oModObj.CR_fGetRegistroANSFornecedor(P_EmpPrest, pCodFornecedor) & "|"
        End If

        Dim RsFun As Short
        RsFun = fGravaDirf(RegDirf01Tx)
        If RsFun = -1 Then
            fGeraRegInfOperPlanoPrivAssMed = -1
            Exit Function
        End If

        fGeraRegInfOperPlanoPrivAssMed = 0
        Exit Function


GeraOperPlanoPriv_Err:

        Dim iret As Short
        ' Same handler pattern as the beneficiary generator; only the context text differs.
        iret = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Inf. Operadora Plano Privado Ass. Médica")

        Select Case iret
            Case 4
                Resume
            Case 5
                Resume Next
        End Select

        fGeraRegInfOperPlanoPrivAssMed = -1

    End Function

End Class
