' Builds pipe-delimited DIRF text records for private health plans and writes each through
' fGravaDirf: an OPSE operator record, then a TPSE record for the plan holder, followed by DTPSE
' records for dependents. Every builder assembles its line in the shared field RegDirf01Tx and
' overwrites it, so each record must be written before the next one is built. Holder and
' dependents come from vtRegBenef: element 1 is the holder and elements 2 onward are dependents.
' After each TPSE or DTPSE record is written, fBuscaReembolsos is called for that person.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports VBLibrary.Compatibility

Partial Friend Class f76Dirf2017ES
    Inherits VBLibrary.VB6Form

    Public WithEvents Label6 As VBLibrary.VB6Label
    Public WithEvents Label8 As VBLibrary.VB6Label
    Public WithEvents Label9 As VBLibrary.VB6Label
    Public WithEvents SSTab1_TabPage4 As System.Windows.Forms.TabPage
    Public WithEvents Frame6 As VBLibrary.VB6Frame
    Public WithEvents txeCpfRespEst As VBLibrary.VB6MaskEdBox
    Public WithEvents Label10 As VBLibrary.VB6Label
    Public WithEvents Label11 As VBLibrary.VB6Label
    Public WithEvents Frame4 As VBLibrary.VB6Frame
    Public WithEvents txeDataEvento As VBLibrary.VB6MaskEdBox
    Public WithEvents Label14 As VBLibrary.VB6Label
    Public WithEvents CMDialog1_old As VBLibrary.VB6CommonDialog
    Public WithEvents cmdRelEsp As VBLibrary.VB6CommandButton
    Public WithEvents cmdGera As VBLibrary.VB6CommandButton
    Public WithEvents CRTBAR1 As CRToolBar80.CRTBAR
    Public WithEvents PL1 As CRPLst80.PL
    Public WithEvents Label15 As VBLibrary.VB6Label
    Public WithEvents Label1 As VBLibrary.VB6Label

    'Mantem o codigo da Empresa que esta sendo processada

    Private Function fGeraRegBenefAssMed() As Short

        Dim X, L As Short
        Dim iLin As Short

        Dim sValor As String = ""

        On Error GoTo TRATA_ERRO

        ' Eleven integer digits plus two decimals, with the separator dropped, e.g. 1234.5 gives
        ' "00000001234.50" and then "0000000123450".
        sValor = VB.Left(VBLibrary.VB6Methods.Format6(vtRegBenef(1).Valor, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(vtRegBenef(1).Valor, "00000000000.00", 0, 0), 2)
        sValor = fFmtVlr13x2(sValor)
        RegDirf01Tx = "TPSE"
        RegDirf01Tx = RegDirf01Tx & "|"
        RegDirf01Tx = RegDirf01Tx & vtRegBenef(1).CPF
        RegDirf01Tx = RegDirf01Tx & "|"
        RegDirf01Tx = RegDirf01Tx & fElimEsp(vtRegBenef(1).Nome)
        RegDirf01Tx = RegDirf01Tx & "|"
        RegDirf01Tx = RegDirf01Tx & sValor
        RegDirf01Tx = RegDirf01Tx & "|"
        ' A -1 from the write stops generation and is passed up to the caller.
        X = fGravaDirf(RegDirf01Tx)
        If X = -1 Then
            fGeraRegBenefAssMed = -1 ' Sair
            Exit Function
        Else
            '----- ESCRITA DOS BENEFICIARIOS
            X = fBuscaReembolsos(1, vtRegBenef(1).PrestadorCNPJ, vtRegBenef(1).CPFTitular, vtRegBenef(1).CPF, vtRegBenef(1).Nome, CStr(vtRegBenef(1).DataNasc))
            ' Two passes put dependents without a CPF first and those with one after. Blank and
            ' non-blank trimmed CPFs split the list, so each dependent is written exactly once.
            ' For example, index 2 with a CPF and index 3 without one are written in the order 3,
            ' 2.
            For L = 1 To 2
                ' Starts at 2 because element 1 is the holder; when the upper bound is 1, no DTPSE
                ' records are written.
                For iLin = 2 To VBLibrary.VB6ArrayMethods.UBound6(vtRegBenef, 1)
                    'Exibe beneficiários sem CPF
                    If L = 1 And Trim(vtRegBenef(iLin).CPF) = "" Then
                        If GeraDependente(iLin, sValor, X) = -1 Then
                            fGeraRegBenefAssMed = -1 ' Sair
                            Exit Function
                        End If
                    End If
                    'Exibe beneficiários com CPF
                    If L = 2 And Trim(vtRegBenef(iLin).CPF) <> "" Then
                        If GeraDependente(iLin, sValor, X) = -1 Then
                            fGeraRegBenefAssMed = -1 ' Sair
                            Exit Function
                        End If
                    End If
                Next iLin
            Next L
            Exit Function
        End If


' A CR_TrataErros result of 4 retries the failing statement and 5 continues after it; any other
' result returns -1.
TRATA_ERRO:
        X = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Inf. Beneficiários Plano Privado Ass. Médica")
        Select Case X
            Case 4 'resume
                Resume
            Case 5 'resume next
                Resume Next
        End Select
        fGeraRegBenefAssMed = -1

    End Function

    ''' <summary>
    ''' sValor and RsFun are ByRef, so the caller's value string and status variable are overwritten
    ''' by each call.
    ''' </summary>
    Private Function GeraDependente(ByRef i As Short, ByRef sValor As String, ByRef RsFun As Short) As Short

        ' ----- ESCRITA DOS BENEFICIARIOS
        RegDirf01Tx = "DTPSE"
        RegDirf01Tx = RegDirf01Tx & "|"
        RegDirf01Tx = RegDirf01Tx & vtRegBenef(i).CPF
        RegDirf01Tx = RegDirf01Tx & "|"
        ' An invalid birth date leaves the field empty. A valid one is written as year, month and
        ' day with zero-padded month and day, e.g. 3 July 1990 becomes "19900703".
        If Not VBLibrary.VB6Methods.IsDate6(vtRegBenef(i).DataNasc) Then
            RegDirf01Tx = RegDirf01Tx & "|"
        Else
            RegDirf01Tx = RegDirf01Tx & Year(vtRegBenef(i).DataNasc) & VBLibrary.VB6Methods.Format6(Month(vtRegBenef(i).DataNasc), "0#", 0, 0) & VBLibrary.VB6Methods.Format6(Day(vtRegBenef(i).DataNasc), "0#", 0, 0)
            RegDirf01Tx = RegDirf01Tx & "|"
        End If
        RegDirf01Tx = RegDirf01Tx & fElimEsp(vtRegBenef(i).Nome)
        RegDirf01Tx = RegDirf01Tx & "|"
        'Incluir Relacao de Dependencia
        RegDirf01Tx = RegDirf01Tx & vtRegBenef(i).RelDepend
        RegDirf01Tx = RegDirf01Tx & "|"

        sValor = VB.Left(VBLibrary.VB6Methods.Format6(vtRegBenef(i).Valor, "00000000000.00", 0, 0), 11) & VB.Right(VBLibrary.VB6Methods.Format6(vtRegBenef(i).Valor, "00000000000.00", 0, 0), 2)
        sValor = fFmtVlr13x2(sValor)
        RegDirf01Tx = RegDirf01Tx & sValor
        RegDirf01Tx = RegDirf01Tx & "|"

        RsFun = fGravaDirf(RegDirf01Tx)
        If RsFun = -1 Then
            GeraDependente = -1 ' Sair
            Exit Function
        End If

        ' RsFun takes the reimbursement lookup result, but the function still returns 0 after this
        ' call.
        RsFun = fBuscaReembolsos(2, vtRegBenef(i).PrestadorCNPJ, vtRegBenef(i).CPFTitular, vtRegBenef(i).CPF, vtRegBenef(i).Nome, CStr(vtRegBenef(i).DataNasc))

        GeraDependente = 0 ' OK

    End Function


    Private Function fGeraRegInfOperPlanoPrivAssMed(ByVal pCodFornecedor As String) As Short

        On Error GoTo TRATA_ERRO

        Dim RsFun As Short

        RegDirf01Tx = "OPSE"
        RegDirf01Tx = RegDirf01Tx & "|"
        ' The CNPJ comes from the current row of dsethea.
        RegDirf01Tx = RegDirf01Tx & dsethea.Fields("prsCGCCompleto").Value & "|"
        ' When P_EmpPrest is not "000", the supplier name is looked up under sCodEmp; otherwise it
        ' is looked up under P_EmpPrest itself.
        If CR77Lib.P_EmpPrest <> "000" Then
            RegDirf01Tx = RegDirf01Tx & CR77Lib.oModObj.CR_fGetNomeFornecedor(sCodEmp, pCodFornecedor) & "|"
        Else
            RegDirf01Tx = RegDirf01Tx & CR77Lib.oModObj.CR_fGetNomeFornecedor(CR77Lib.P_EmpPrest, pCodFornecedor) & "|"
        End If

        ' The ANS registration is looked up under the same company code chosen for the name above.
        If CR77Lib.P_EmpPrest <> "000" Then
            RegDirf01Tx = RegDirf01Tx & CR77Lib.oModObj.CR_fGetRegistroANSFornecedor(sCodEmp, pCodFornecedor) & "|"
        Else
            RegDirf01Tx = RegDirf01Tx & CR77Lib.oModObj.CR_fGetRegistroANSFornecedor(CR77Lib.P_EmpPrest, pCodFornecedor) & "|"
        End If

        RsFun = fGravaDirf(RegDirf01Tx)
        If RsFun = -1 Then
            fGeraRegInfOperPlanoPrivAssMed = -1 ' Sair
            Exit Function
        End If

        fGeraRegInfOperPlanoPrivAssMed = 0 ' OK
        Exit Function

' Handles errors the same way as fGeraRegBenefAssMed: 4 retries, 5 continues, and any other result
' returns -1.
TRATA_ERRO:
        RsFun = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Inf. Operadora Plano Privado Ass. Médica")
        Select Case RsFun
            Case 4 'resume
                Resume
            Case 5 'resume next
                Resume Next
        End Select

        fGeraRegInfOperPlanoPrivAssMed = -1

    End Function

End Class
