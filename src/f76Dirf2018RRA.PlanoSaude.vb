' Builds the health-plan part of a pipe-delimited DIRF file, one text line at a time, and passes
' each line to fGravaDirf, which returns -1 on failure. fGeraRegInfOperPlanoPrivAssMed writes the
' operator line and then copies the operator CNPJ into sCnpjPrestadora. fGeraRegBenefAssMed reads
' vtRegBenef, where entry 1 is the holder and entries 2 upward are dependents. It writes the
' holder line, then uses GeraDependente for each dependent line, and calls fBuscaReembolsos after
' each holder or dependent line is written. Every builder reuses the shared RegDirf01Tx buffer,
' and the functions return 0 on success and -1 on failure.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VBLibrary
Imports ADODB

Partial Class f76Dirf2018RRA
	Inherits VBLibrary.VB6Form

#Region "Windows Form Designer generated code "
	Public WithEvents Label9 As VBLibrary.VB6Label
	Public WithEvents Label8 As VBLibrary.VB6Label
	Public WithEvents Label6 As VBLibrary.VB6Label
	Public WithEvents Label7 As VBLibrary.VB6Label
	Public WithEvents Label5 As VBLibrary.VB6Label
	Public WithEvents Label4 As VBLibrary.VB6Label
	Public WithEvents txeCPF As VBLibrary.VB6MaskEdBox
    Public WithEvents txEmailResp As VBLibrary.VB6TextBox
    Public WithEvents txFax As VBLibrary.VB6TextBox
    Public WithEvents txRamalResp As VBLibrary.VB6TextBox
    Public WithEvents txTel As VBLibrary.VB6TextBox
    Public WithEvents txNomeResp As VBLibrary.VB6TextBox
    Public WithEvents SSTab1_TabPage4 As System.Windows.Forms.TabPage
    Public WithEvents Frame4 As VBLibrary.VB6Frame
    Public WithEvents txeDataEvento As VBLibrary.VB6MaskEdBox
    Public WithEvents Label14 As VBLibrary.VB6Label
    Public WithEvents Frame6 As VBLibrary.VB6Frame
    Public WithEvents txeCpfRespEst As VBLibrary.VB6MaskEdBox
    Public WithEvents Label10 As VBLibrary.VB6Label
    Public WithEvents Label11 As VBLibrary.VB6Label
    Public WithEvents CMDialog1_old As VBLibrary.VB6CommonDialog
    Public WithEvents cmdRelEsp As VBLibrary.VB6CommandButton
    Public WithEvents cmdGera As VBLibrary.VB6CommandButton
    Public WithEvents CRTBAR1 As CRToolBar80.CRTBAR
    Public WithEvents PL1 As CRPLst80.PL
    Public WithEvents Label15 As VBLibrary.VB6Label
    Public WithEvents cmdComprovPJ As VBLibrary.VB6CommandButton
    Public WithEvents chkTratamOutrRendIsentos As VBLibrary.VB6CheckBox
#End Region 
	
	'Assistência Médica
	Private Function fGeraRegBenefAssMed() As Short
		
		Dim seq As New Stack(Of Integer)
		
		Dim sValor, sValorZ, sValorZZ As String
		Dim Registro As String
		Dim i, j As Short
		Dim vbResult As MsgBoxResult
		Dim sDiretorio As String
		Dim sValorBenef As String
        Dim sValorTrat As String
        Dim sMatricBenef As String
		Dim nTamCod As Short
		Dim sCod As String
		Dim sValorZFiller, sTexto As String
		Dim strCodFunc As String
		Dim sCodFunc As String
        Dim sCodFornecedor As String
		Dim P_CodFornecedor As String
		Dim lPosicao As Integer
		Dim sNumRecibo As String
		Dim sCodModulo As String
        Dim sCNPJ, sNumero2, sNumero1 As String
        Dim sAnoBase As String
        Dim sCFOP As String
        Dim sCodVerba As String
        Dim sCodPlanoSaude As String
        Dim sCNPJOperadoraPlanoSaude As String
        Dim sCodigoANSPlanoSaude As String
        Dim sCodTipoPlanoSaude As String
        Dim sCodCoberAdicionalPlanoSaude As String
        Dim sRelDependPlanoSaude As String
        Dim sNomePlanoSaude As String
        Dim sCPFPlanoSaude As String
        Dim sDataNascPlanoSaude As String
        Dim sNomeDependPlanoSaude As String
        Dim sCPFDependPlanoSaude As String
        Dim sRelacDependPlanoSaude As String
        Dim sSqlNPrest As String
		
		Dim rsFunc As ADODB.Recordset
        Dim rsBenefAssMed As ADODB.Recordset
        Dim rsVerbas As ADODB.Recordset
		Dim rsOpString As ADODB.Recordset
		Dim sPrestador As String
		Dim intQtdeDiasFunc As Short
		Dim intQtdeDiasFuncAux As Short
        Dim vlTotRen As Decimal
		Dim bResult As Boolean
		Dim vPerido(,) As Object
        Dim sSqlBenefAssMed As String
		Dim idx As Short
		Dim m_rsBenef As ADODB.Recordset
		Dim m_sSQL As String
		''''''''''''''''''''''''''''''''''''''''''''''''
		'Campos Layout
		Dim sCpfTitular, sCpfBenef As String
		Dim rsBenefAssMed1 As ADODB.Recordset
		
		Dim ind As Short
		Dim sTpRel As String
        Dim endereco As String
		Dim ctrlVlr As String
		Dim cpfFunc As String
        ''
        Dim sNomeSegur As String
		Dim SqlC As String
		''
		Dim Sql2 As String
        Dim CNPJ_CPF_PL, sCatSocTrab As String
		Dim vResult, vBit, sSitFunc, sValor13x2 As String
		Dim sTpPago As String
		Dim sCodBenef, sCodFunci As String
		Dim vVetLote(,) As Object
		Dim nj As Short
		Dim sCatSocTrabFunc As String
		Dim cStrCPF As String
		Dim sNumSusep As String 'Número do processo no SUSEP da Operadora do Plano de Saúde
        Dim sTipoPagto As String
		Dim sCodLote As String
		Dim sDtNasc As String
	
	' The handler also catches errors raised inside GeraDependente, because that function has no
	' handler of its own, so a Resume here re-runs the whole call.
	On Error GoTo TrataErro
		
		''''''''''''''''''''''''''''''''''''''''''''''''''''
		'GERA REGISTRO BENEFICIÁRIO
		''''''''''''''''''''''''''''''''''''''''''''''''''''
		sValor = Microsoft.VisualBasic.Left(VB6Methods.Format6(vtRegBenef(1).Valor, "00000000000.00", 0, 0), 11) & Microsoft.VisualBasic.Right(VB6Methods.Format6(vtRegBenef(1).Valor, "00000000000.00", 0, 0), 2) 'Rendimentos tributáveis
		sValor = fFmtVlr13x2(sValor)
		'
		RegDirf01Tx = "TPSE" & "|" & vtRegBenef(1).CPF & "|" & fElimEsp(vtRegBenef(1).Nome) & "|" & sValor & "|"
		'
        i = fGravaDirf(RegDirf01Tx)
		'
		If i = -1 Then
            fGeraRegBenefAssMed = -1
			Exit Function
		End If
		' Passing 1 marks the holder. The result overwrites i, and i is then handed ByRef to
		' GeraDependente, which overwrites it again.
		i = fBuscaReembolsos(1, vtRegBenef(1).PrestadorCNPJ, vtRegBenef(1).CPFTitular, vtRegBenef(1).CPF, vtRegBenef(1).Nome, vtRegBenef(1).DataNasc)
		'
		
        For j = 1 To 2
			For idx = 2 To VB6ArrayMethods.UBound6(vtRegBenef, 1)
				If j = 1 And Trim(vtRegBenef(idx).CPF) = "" Then
                    If GeraDependente(sValor, idx, i) = -1 Then
                        fGeraRegBenefAssMed = -1
                        Exit Function
                    Else
                        Continue For
                    End If
                End If
                If j = 2 And Trim(vtRegBenef(idx).CPF) <> "" Then
                    If GeraDependente(sValor, idx, i) = -1 Then
                        fGeraRegBenefAssMed = -1
                        Exit Function
                    End If
                End If

			Next 
		Next 
		' False converts to 0 in the Short result, which means success.
		fGeraRegBenefAssMed = False
		'
		Exit Function
		'
TrataErro: 
		' A result of 4 retries the failing statement and 5 skips past it. Any other result
		' returns True, which is -1 as a Short, the same code as a failed write.
		ind = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Inf. Beneficiários Plano Privado Ass. Médica")
		Select Case ind
            Case 4
                Resume
            Case 5
                Resume Next
            Case Else
                fGeraRegBenefAssMed = True
                Exit Function
        End Select
	End Function

    ''' <summary>
    ''' Writes one dependent line and then looks up that dependent's reimbursements. All parameters
    ''' are ByRef. sValor receives the formatted value and RsFun receives the results of the write
    ''' and the lookup, both of which overwrite the caller's variables. The return is -1 only when
    ''' fGravaDirf fails and 0 otherwise.
    ''' </summary>
    Private Function GeraDependente(ByRef sValor As String, ByRef i As Short, ByRef RsFun As Short) As Short
        RegDirf01Tx = "DTPSE" & "|" & vtRegBenef(i).CPF & "|"
        ' An invalid or empty birth date still adds a separator, so the field stays empty and the
        ' field count does not change.
        If Not VB6Methods.IsDate6(vtRegBenef(i).DataNasc) Then
            RegDirf01Tx = RegDirf01Tx & "|"
        Else
            ' The date is written as yyyymmdd with a zero-padded month and day, so 5 March 2010
            ' becomes "20100305".
            RegDirf01Tx = RegDirf01Tx & Year(CDate(vtRegBenef(i).DataNasc)) & VB6Methods.Format6(Month(CDate(vtRegBenef(i).DataNasc)), "0#", 0, 0) & VB6Methods.Format6(Day(CDate(vtRegBenef(i).DataNasc)), "0#", 0, 0) & "|"
        End If
        RegDirf01Tx = RegDirf01Tx & fElimEsp(vtRegBenef(i).Nome) & "|"
        RegDirf01Tx = RegDirf01Tx & vtRegBenef(i).RelDepend & "|"
        sValor = Microsoft.VisualBasic.Left(VB6Methods.Format6(vtRegBenef(i).Valor, "00000000000.00", 0, 0), 11) & Microsoft.VisualBasic.Right(VB6Methods.Format6(vtRegBenef(i).Valor, "00000000000.00", 0, 0), 2) 'Rendimentos tributáveis
        sValor = fFmtVlr13x2(sValor)
        RegDirf01Tx = RegDirf01Tx & sValor & "|"
        '
        RsFun = fGravaDirf(RegDirf01Tx)
        ' The reimbursement lookup runs only after a successful write. Its result replaces RsFun
        ' but does not affect the return value.
        If RsFun = -1 Then
            GeraDependente = -1
        Else
            ' Passing 2 marks a dependent, where the holder call passes 1.
            RsFun = fBuscaReembolsos(2, vtRegBenef(i).PrestadorCNPJ, vtRegBenef(i).CPFTitular, vtRegBenef(i).CPF, vtRegBenef(i).Nome, vtRegBenef(i).DataNasc)

            GeraDependente = 0
        End If
    End Function

    ''' <summary>
    ''' Writes the operator line as tag, CNPJ, supplier name and ANS registry, taking the CNPJ from
    ''' the current dsethea row. The CNPJ is saved to sCnpjPrestadora only after the write succeeds.
    ''' The function returns 0 on success and -1 on a write failure or a handled error.
    ''' </summary>
    Private Function fGeraRegInfOperPlanoPrivAssMed(ByVal pCodFornecedor As String) As Short
        Dim sCNPJPlanoSaude As String
		Dim sCodigoCNPJ As String
		Dim sMensagem As String
		Dim rsBenefDepend As ADODB.Recordset
		Dim lPosIni As Integer
		Dim sCpfAux As String
		Dim sTamCPF As String
		Dim i As Short
		'
		On Error GoTo TrataErro
		'
		RegDirf01Tx = "OPSE" & "|"
        RegDirf01Tx = RegDirf01Tx & dsethea.Fields("prsCGCCompleto").Value & "|"


        ' When P_EmpPrest is not "000", the supplier lookup uses sCodEmp as the company code.
        ' Otherwise it passes P_EmpPrest, that is "000". The ANS lookup below makes the same
        ' choice.
        If CR77Lib.P_EmpPrest <> "000" Then
            RegDirf01Tx = RegDirf01Tx & CR77Lib.oModObj.CR_fGetNomeFornecedor(sCodEmp, pCodFornecedor) & "|"
        Else
            RegDirf01Tx = RegDirf01Tx & CR77Lib.oModObj.CR_fGetNomeFornecedor(CR77Lib.P_EmpPrest, pCodFornecedor) & "|"
        End If

        If CR77Lib.P_EmpPrest <> "000" Then
            RegDirf01Tx = RegDirf01Tx & CR77Lib.oModObj.CR_fGetRegistroANSFornecedor(sCodEmp, pCodFornecedor) & "|"
        Else
            RegDirf01Tx = RegDirf01Tx & CR77Lib.oModObj.CR_fGetRegistroANSFornecedor(CR77Lib.P_EmpPrest, pCodFornecedor) & "|"
        End If


        fGeraRegInfOperPlanoPrivAssMed = fGravaDirf(RegDirf01Tx)
		If fGeraRegInfOperPlanoPrivAssMed = -1 Then
			Exit Function
		End If
        '
        sCnpjPrestadora = "" & dsethea.Fields("prsCGCCompleto").Value
        fGeraRegInfOperPlanoPrivAssMed = False
		Exit Function
TrataErro: 
		' Uses the same handler codes as the beneficiary function: 4 retries, 5 skips the
		' statement, and anything else returns True, which is -1.
		i = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Inf. Operadora Plano Privado Ass. Médica")
		Select Case i
            Case 4
                Resume
            Case 5
                Resume Next
            Case Else
                fGeraRegInfOperPlanoPrivAssMed = True
                Exit Function
        End Select
    End Function
End Class
