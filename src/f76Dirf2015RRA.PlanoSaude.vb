' Builds the health-plan records of the DIRF output as pipe-delimited text and passes each record
' to fGravaDirf. The operator routine writes one OPSE line per supplier code. The beneficiary
' routine writes a TPSE line for the holder in element 1 of vtRegBenef, then calls GeraDependente
' for one DTPSE line per later element. Every line is assembled in the shared RegDirf01Tx, so each
' line must be written before the next one is built. A -1 from fGravaDirf ends the routine at once
' with -1.
Partial Friend Class f76Dirf2015RRA
    Inherits VBLibrary.VB6Form

#Region "Declarações de Controles"
    Public WithEvents Label7 As VBLibrary.VB6Label
    Public WithEvents Label6 As VBLibrary.VB6Label
    Public WithEvents Label8 As VBLibrary.VB6Label
    Public WithEvents Label9 As VBLibrary.VB6Label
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
    Public WithEvents Label15 As VBLibrary.VB6Label
    Public WithEvents Shape1 As VBLibrary.VB6Shape
    Public WithEvents Label1 As VBLibrary.VB6Label
#End Region

#Region "Geração da DIRF"
#End Region

#Region "Funções"
    Private Function fGeraRegBenefAssMed() As Short
        ' .............................................................................................
        ' Propósito: Cria o Registro de Beneficiários de Plano Privado de Assistência Médica
        ' .............................................................................................
        On Error GoTo L0

        Dim sValor As String = ""
        Dim RsFun As Short
        Dim lConta As Short
        Dim iErro As Short
        Dim i As Short
        Dim col As New Stack(Of Integer)

        ' Joins the 11 characters before the separator and the 2 after it, dropping the separator.
        ' For example, 00000001234.50 becomes 0000000123450 before fFmtVlr13x2 receives it.
        sValor = Microsoft.VisualBasic.Left(VBLibrary.VB6Methods.Format6(vtRegBenef(1).Valor, "00000000000.00", 0, 0), 11) & Microsoft.VisualBasic.Right(VBLibrary.VB6Methods.Format6(vtRegBenef(1).Valor, "00000000000.00", 0, 0), 2)
        sValor = fFmtVlr13x2(sValor)

        RegDirf01Tx = "TPSE|"
        RegDirf01Tx = RegDirf01Tx + vtRegBenef(1).CPF & "|"
        RegDirf01Tx = RegDirf01Tx + fElimEsp(vtRegBenef(1).Nome) & "|"
        RegDirf01Tx = RegDirf01Tx + sValor & "|"

        RsFun = fGravaDirf((RegDirf01Tx))
        If RsFun = -1 Then
            fGeraRegBenefAssMed = -1
            Exit Function
        End If

        ' Makes two passes over elements 2 onward. Pass 1 writes the dependents with a blank CPF
        ' and pass 2 writes those with one, so every CPF-less dependent comes first, each group in
        ' array order.
        For lConta = 1 To 2

            For i = 2 To VBLibrary.VB6ArrayMethods.UBound6(vtRegBenef, 1)
                If lConta = 1 And Trim(vtRegBenef(i).CPF) = "" Then

                    If GeraDependente(i, sValor, RsFun) = -1 Then
                        fGeraRegBenefAssMed = -1
                        Exit Function
                    End If

                ElseIf lConta = 2 And Trim(vtRegBenef(i).CPF) <> "" Then

                    If GeraDependente(i, sValor, RsFun) = -1 Then
                        fGeraRegBenefAssMed = -1
                        Exit Function
                    End If
                End If
            Next i
        Next lConta
        ' On success the result is never assigned, so the function returns the Short default of 0.
        Exit Function
L0:
        ' The handler's answer chooses the next step: 4 re-runs the failing statement and 5
        ' continues after it. Code 3, or any other code, falls through to the failure return.
        iErro = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Inf. Beneficiários Plano Privado Ass. Médica")
        Select Case iErro
            Case 4 'retry (repetir acesso)
                Resume
            Case 5 'ignore (ignorar erro)
                Resume Next

            Case 3 'cancel
        End Select
        ' True converts to -1 as a Short, so this path returns the same value as a failed write.
        fGeraRegBenefAssMed = True
    End Function

    ''' <summary>
    ''' Builds one DTPSE line for element i: CPF, birth date, name, relationship and value, each
    ''' followed by a pipe. Returns 0 once written and -1 if the write fails. It has no handler of
    ''' its own, so runtime errors reach the caller's handler.
    ''' </summary>
    Private Function GeraDependente(ByRef i As Short, ByRef sValor As String, ByRef RsFun As String) As Short
        '----------------------------------------------------------------------------------------------
        ' Propósito: Cria o subRegistro de Beneficiários de Plano Privado de Assistência Médica (Dependentes)
        '----------------------------------------------------------------------------------------------

        RegDirf01Tx = "DTPSE|"
        RegDirf01Tx = RegDirf01Tx + vtRegBenef(i).CPF & "|"

        ' An invalid birth date leaves the field empty but still writes its pipe, which keeps the
        ' column positions fixed.
        If Not VBLibrary.VB6Methods.IsDate6(vtRegBenef(i).DataNasc) Then
            RegDirf01Tx = RegDirf01Tx + "|"
        Else
            ' Writes the date as the year followed by a zero-padded month and day; for example, 5
            ' March 1990 gives 19900305.
            RegDirf01Tx = RegDirf01Tx & Year(vtRegBenef(i).DataNasc) _
                              & VBLibrary.VB6Methods.Format6(Month(vtRegBenef(i).DataNasc), "0#", 0, 0) _
                              & VBLibrary.VB6Methods.Format6(Day(vtRegBenef(i).DataNasc), "0#", 0, 0)
            RegDirf01Tx = RegDirf01Tx & "|"
        End If

        RegDirf01Tx = RegDirf01Tx + fElimEsp(vtRegBenef(i).Nome) & "|"

        RegDirf01Tx = RegDirf01Tx + vtRegBenef(i).RelDepend & "|"

        ' Uses the same 13-digit conversion as the holder. Because sValor is ByRef, the result
        ' also overwrites the caller's sValor.
        sValor = Microsoft.VisualBasic.Left(VBLibrary.VB6Methods.Format6(vtRegBenef(i).Valor, "00000000000.00", 0, 0), 11) & Microsoft.VisualBasic.Right(VBLibrary.VB6Methods.Format6(vtRegBenef(i).Valor, "00000000000.00", 0, 0), 2)
        sValor = fFmtVlr13x2(sValor)
        RegDirf01Tx = RegDirf01Tx + sValor & "|"

        RsFun = fGravaDirf((RegDirf01Tx))
        If RsFun = -1 Then
            GeraDependente = -1
            Exit Function
        End If
        GeraDependente = 0
    End Function

    ''' <summary>
    ''' Builds the OPSE line for one supplier: a value from the current row of dsethea, then the
    ''' name and registry value looked up for pCodFornecedor. Returns 0 once written, or -1 on a
    ''' failed write or an unrecovered error.
    ''' </summary>
    Private Function fGeraRegInfOperPlanoPrivAssMed(ByVal pCodFornecedor As String) As Short
        ' .............................................................................................
        ' Propósito: Cria o Registro da Operadora do Plano Privado de Assistência Médica
        ' .............................................................................................
        On Error GoTo L0

        RegDirf01Tx = "OPSE|"
        RegDirf01Tx = RegDirf01Tx & dsethea.Fields("prsCGCCompleto").Value & "|"

        ' When P_EmpPrest is not "000", both lookups use sCodEmp; otherwise they receive "000"
        ' itself.
        If (CR77Lib.P_EmpPrest <> "000") Then
            RegDirf01Tx = RegDirf01Tx + CR77Lib.oModObj.CR_fGetNomeFornecedor(sCodEmp, pCodFornecedor) & "|"
        Else
            RegDirf01Tx = RegDirf01Tx + CR77Lib.oModObj.CR_fGetNomeFornecedor(CR77Lib.P_EmpPrest, pCodFornecedor) & "|"
        End If

        If (CR77Lib.P_EmpPrest <> "000") Then
            RegDirf01Tx = RegDirf01Tx + CR77Lib.oModObj.CR_fGetRegistroANSFornecedor(sCodEmp, pCodFornecedor) & "|"
        Else
            RegDirf01Tx = RegDirf01Tx + CR77Lib.oModObj.CR_fGetRegistroANSFornecedor(CR77Lib.P_EmpPrest, pCodFornecedor) & "|"
        End If


        Dim RsFun As Short
        Dim iErro As Short
        RsFun = fGravaDirf((RegDirf01Tx))
        If RsFun = -1 Then
            fGeraRegInfOperPlanoPrivAssMed = -1
            Exit Function
        End If

        fGeraRegInfOperPlanoPrivAssMed = 0
        Exit Function
L0:
        ' A cancel or any unlisted code ends with -1.
        iErro = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Inf. Operadora Plano Privado Ass. Médica")
        Select Case iErro
            Case 4 'retry (repetir acesso)
                Resume
            Case 5 'ignore (ignorar erro)
                Resume Next

            Case 3 'cancel
        End Select
        fGeraRegInfOperPlanoPrivAssMed = -1
    End Function
#End Region
End Class
