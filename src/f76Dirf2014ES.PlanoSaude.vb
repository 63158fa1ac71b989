Option Strict Off
Option Explicit On
Imports ADODB
Partial Friend Class f76Dirf2014ES
	Inherits VBLibrary.VB6Form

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
	Public WithEvents Shape1 As VBLibrary.VB6Shape
	Public WithEvents Label1 As VBLibrary.VB6Label
	
	' variaveis globais.
	
	''' <summary>
	''' Returns 0 on success and -1 if writing fails. The holder line always comes before any
	''' dependent line.
	''' </summary>
	Private Function fGeraRegBenefAssMed() As Short
        Dim Registro As String
        Dim pilha As New Stack(Of Integer)
        Dim ValorNumerico As String
        Dim RetValFuncao As Short
        Dim Status As Short
        Dim icont As Short
        Dim Ct As Short
        Dim iStatus As Short
        Dim I As Short
        Dim ValorBen As String

        'Tratamento de erros
        On Error GoTo TrataErro
        ValorBen = ""
        ' Dropping the decimal separator by position works for any locale separator. For example,
        ' 3000 formats as "00000003000.00", and Left 11 plus Right 2 gives "0000000300000".
        ValorBen = Strings.Left(VBLibrary.VB6Methods.Format6(vtRegBenef(1).Valor, "00000000000.00", 0, 0), 11) & Strings.Right(VBLibrary.VB6Methods.Format6(vtRegBenef(1).Valor, "00000000000.00", 0, 0), 2)
        'O meu valor entra como 3 000,00 para gerar entra 300000
        ValorBen = fFmtVlr13x2(ValorBen)

        'Gera regsitro com os dados do beneficiario titular
        'I=1 indica beneficiario 1 titular
        '--REGISTRO DO BENEFICIÁRIO
        'CPF do titular, citado anteriormente no [R11];
        'Nome do titular, citado anteriormente no [R11];
        'Valor integral pago a operadora de Plano de Saúde pelo beneficiário titular e seus dependentes.

        RegDirf01Tx = "TPSE|"
        RegDirf01Tx = RegDirf01Tx & vtRegBenef(1).CPF & "|"
        RegDirf01Tx = RegDirf01Tx & fElimEsp(vtRegBenef(1).Nome) & "|"

        RegDirf01Tx = RegDirf01Tx & ValorBen & "|"

        Status = fGravaDirf(RegDirf01Tx)

        If Status = -1 Then
            fGeraRegBenefAssMed = -1
            Exit Function
        End If

        '--REGISTRO DOS DEPENDENTES

        For Ct = 1 To 2
            ' Index 1 is the holder, so dependents start at 2. The two conditions are exclusive,
            ' so each dependent is written exactly once. If the array holds only the holder, no
            ' dependent lines are written.
            For I = 2 To VBLibrary.VB6ArrayMethods.UBound6(vtRegBenef, 1)
                ' Criterio 1 sem CPf preenchido na table Salarios
                'GERA PRIMEIRO SEM CPF PARA POUPAR ESPAÇO NO ARQUIVO LOTE NA HORA DE GRAVAR
                If Ct = 1 And Trim(vtRegBenef(I).CPF) = "" Then
                    ' ValorBen and Status are passed ByRef and overwritten with this dependent's
                    ' values. After the first dependent, ValorBen no longer holds the holder's
                    ' amount.
                    iStatus = GeraDependente(I, ValorBen, Status)
                    If iStatus = -1 Then
                        fGeraRegBenefAssMed = -1
                        Exit Function
                    End If
                End If
                ' Critero 2 com CPf preenchido na table Salarios
                If Ct = 2 And Trim(vtRegBenef(I).CPF) <> "" Then
                    iStatus = GeraDependente(I, ValorBen, Status)
                    If iStatus = -1 Then
                        fGeraRegBenefAssMed = -1
                        Exit Function
                    End If
                End If
            Next I
        Next Ct

        fGeraRegBenefAssMed = 0
        Exit Function

TrataErro:
        ' Only a return of 4 retries the failing statement, and only 5 skips it. Any other value
        ' makes the function return -1.
        RetValFuncao = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Inf. Beneficiários Plano Privado Ass. Médica")

        Select Case RetValFuncao
            Case 4
                Resume
            Case 5
                Resume Next
        End Select

        fGeraRegBenefAssMed = -1
    End Function
	
	Private Function GeraDependente(ByRef i As Short, ByRef sValor As String, ByRef RsFun As String) As Short
		'I= indica beneficiario N dependente
		'REGISTRODOS DEPENDENTES
		'Número de inscrição do respectivo dependente no CPF;
		'Data de nascimento do respectivo dependente;
		'Nome do respectivo dependente;
		'Relação de dependência existente entre o beneficiário titular e respectivo dependente (OBS: colocar o texto igual está na tabela mdta030 do MAN);
		'Valor integral pago a Operadora do Plano de Saúde por cada dependente.
		
		'CODIGOS DE RELACIONAMENTO ESCOLHEMOS O NOME EXATO DA TABELA
		'00-Titular
		'01-Pai
		'02-Mãe
		'03-Cônjuge/Companheiro
		'04-Filho/Enteado
		'05-Outros depende do enquadramento jurídico
		'06-irmãos/netos
		
		RegDirf01Tx = "DTPSE|"
		RegDirf01Tx = RegDirf01Tx & vtRegBenef(i).CPF & "|"
		
		' A missing or invalid birth date still writes the separator, so the field count stays the
		' same.
		If Not (VBLibrary.VB6Methods.IsDate6(vtRegBenef(i).DataNasc)) Then
			RegDirf01Tx = RegDirf01Tx & "|"
		Else
			' The date is written as yyyyMMdd. For example, 5 March 2010 becomes "20100305".
			RegDirf01Tx = RegDirf01Tx & CStr(Year(vtRegBenef(i).DataNasc)) & VBLibrary.VB6Methods.Format6(Month(vtRegBenef(i).DataNasc), "0#", 0, 0) & VBLibrary.VB6Methods.Format6(Day(vtRegBenef(i).DataNasc), "0#", 0, 0) & "|"
		End If
		
		RegDirf01Tx = RegDirf01Tx & fElimEsp(vtRegBenef(i).Nome) & "|"
		RegDirf01Tx = RegDirf01Tx & vtRegBenef(i).RelDepend & "|"
		sValor = Strings.Left(VBLibrary.VB6Methods.Format6(vtRegBenef(i).Valor, "00000000000.00", 0, 0), 11) & Strings.Right(VBLibrary.VB6Methods.Format6(vtRegBenef(i).Valor, "00000000000.00", 0, 0), 2)
		'O meu valor entra como 3 000,00 para gerar entra 300000
		sValor = fFmtVlr13x2(sValor)
		RegDirf01Tx = RegDirf01Tx & sValor & "|"
		
		' RsFun is a string, so comparing it with -1 relies on the implicit conversion that Option
		' Strict Off allows.
		RsFun = CStr(fGravaDirf(RegDirf01Tx))
		If RsFun = -1 Then
			GeraDependente = -1
		Else
			GeraDependente = 0
		End If
	End Function
	
	Private Function fGeraRegInfOperPlanoPrivAssMed(ByVal pCodFornecedor As String) As Short
		Dim Retorno As Short
		Dim RetValFuncao As Short
		'Tratamento de erros
		On Error GoTo TrataErro
		
		RegDirf01Tx = "OPSE|"
		
		' dsethea is not opened here and must already be positioned on a record.
		RegDirf01Tx = RegDirf01Tx & dsethea.Fields("prsCGCCompleto").Value & "|"
		
		' When P_EmpPrest is not "000", the supplier lookups use sCodEmp. Otherwise they use
		' "000".
		If P_EmpPrest <> "000" Then 
			RegDirf01Tx = RegDirf01Tx & oModObj.CR_fGetNomeFornecedor(sCodEmp, pCodFornecedor) & "|"
		Else 
			RegDirf01Tx = RegDirf01Tx & oModObj.CR_fGetNomeFornecedor(P_EmpPrest, pCodFornecedor) & "|"
		End If 
		
		If P_EmpPrest <> "000" Then 
			RegDirf01Tx = RegDirf01Tx & oModObj.CR_fGetRegistroANSFornecedor(sCodEmp, pCodFornecedor) & "|"
		Else 
			RegDirf01Tx = RegDirf01Tx & oModObj.CR_fGetRegistroANSFornecedor(P_EmpPrest, pCodFornecedor) & "|"
		End If 
		
		Retorno = fGravaDirf(RegDirf01Tx)
		
		If Retorno = -1 Then
			fGeraRegInfOperPlanoPrivAssMed = -1
			Exit Function
		End If
		fGeraRegInfOperPlanoPrivAssMed = 0
		Exit Function
		
TrataErro: 
		RetValFuncao = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Inf. Operadora Plano Privado Ass. Médica")
		
		Select Case RetValFuncao
			Case 4
				Resume 
			Case 5
				Resume Next
		End Select
		
		fGeraRegInfOperPlanoPrivAssMed = -1
	End Function
End Class
