Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VBLibrary
Imports VBLibrary.VB6Methods
Imports VBLibrary.VB6ArrayMethods
Imports System.Collections.Generic

Partial Friend Class f76Dirf2012ES
	Inherits VBLibrary.VB6Form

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
	Public WithEvents Shape1 As VBLibrary.VB6Shape
	Public WithEvents Label1 As VBLibrary.VB6Label

    Private Function fGeraRegBenefAssMed() As Short

        'Geração do REGISTRO SPE - Beneficiários de Plano de Saúde
        'Parâmetros:    Nenhum
        'Retorno:       True (-1) --> Erro
        '               False (0) --> Operação efetuada com sucesso

        Dim i As Short
        Dim pResposta As Short
        Dim sValor As String
        Dim sLinha As String
        Dim NumReg As Short
        Dim RsFun As String
        Dim Cont As Short

        On Error GoTo TrataErro

        fGeraRegBenefAssMed = False

        Dim StackPilhaH As New Stack(Of Integer)


        ' Keeps the 11 integer digits and the 2 cents digits and drops the separator, e.g. 1234.5
        ' gives "00000001234.50", which becomes "0000000123450".
        sValor = VB.Left(Format6(vtRegBenef(1).Valor, "00000000000.00", 0, 0), 11) & VB.Right(Format6(vtRegBenef(1).Valor, "00000000000.00", 0, 0), 2)
        sValor = fFmtVlr13x2(sValor)

        RegDirf01Tx = "TPSE|"
        RegDirf01Tx = RegDirf01Tx & vtRegBenef(1).CPF & "|"
        RegDirf01Tx = RegDirf01Tx & fElimEsp(vtRegBenef(1).Nome) & "|"
        RegDirf01Tx = RegDirf01Tx & sValor & "|"

        NumReg = fGravaDirf(RegDirf01Tx)
        ' True is -1 here, so this matches the error return that the header describes.
        If NumReg = True Then
            fGeraRegBenefAssMed = True
            Exit Function
        End If

        ' Two passes put every dependant with a blank CPF ahead of those with a CPF. Index 1 is
        ' the holder, so dependants start at 2.
        For Cont = 1 To 2
            For i = 2 To UBound6(vtRegBenef, 1)
                'Se em outras pessoas não constar o CPF  aponta como 0000
                If Cont = 1 And Trim(vtRegBenef(i).CPF) = "" Then
                    ' NumReg goes in as the ByRef RsFun argument, so it receives the write status.
                    ' sValor is also ByRef and is overwritten with this dependant's value.
                    pResposta = GeraDependente(i, sValor, NumReg)
                    If pResposta = True Then
                        fGeraRegBenefAssMed = True
                        Exit Function
                    End If
                End If

                If Cont = 2 And Trim(vtRegBenef(i).CPF) <> "" Then
                    pResposta = GeraDependente(i, sValor, NumReg)
                    If pResposta = True Then
                        fGeraRegBenefAssMed = True
                        Exit Function
                    End If
                End If
            Next i
        Next Cont

        Exit Function

TrataErro:

        ' A result of 4 retries the failing line and 5 skips it. Any other result returns True
        ' (error).
        Select Case oErr.CR_TrataErros((Err.Number), ErrorToString(), (0), "Geração DIRF - Inf. Beneficiários Plano Privado Ass. Médica")
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGeraRegBenefAssMed = True

    End Function

    Private Function GeraDependente(ByRef i As Short, ByRef sValor As String, ByRef RsFun As String) As Short

        'Geração do Registro que faz o balanceamento com Titular param empresa 30
        'Retorno:       True (-1) --> Erro
        '               False (0) --> Operação efetuada com sucesso

        GeraDependente = False

        RegDirf01Tx = "DTPSE|"
        RegDirf01Tx = RegDirf01Tx & vtRegBenef(i).CPF & "|"
        If Not IsDate6(vtRegBenef(i).DataNasc) Then
            RegDirf01Tx = RegDirf01Tx & "" & "|"
        Else
            ' Writes the birth date as yyyymmdd, e.g. 5 March 1990 becomes "19900305". An invalid
            ' date leaves the field empty but keeps its separator.
            RegDirf01Tx = RegDirf01Tx & Year(vtRegBenef(i).DataNasc) & Format6(Month(vtRegBenef(i).DataNasc), "0#", 0, 0) & Format6(Day(vtRegBenef(i).DataNasc), "0#", 0, 0)
            RegDirf01Tx = RegDirf01Tx & "|"
        End If
        RegDirf01Tx = RegDirf01Tx & fElimEsp(vtRegBenef(i).Nome) & "|"
        RegDirf01Tx = RegDirf01Tx & vtRegBenef(i).RelDepend & "|"

        sValor = VB.Left(Format6(vtRegBenef(i).Valor, "00000000000.00", 0, 0), 11) & VB.Right(Format6(vtRegBenef(i).Valor, "00000000000.00", 0, 0), 2)
        sValor = fFmtVlr13x2(sValor)
        RegDirf01Tx = RegDirf01Tx & sValor & "|"

        ' RsFun is ByRef, so the caller sees this status.
        RsFun = fGravaDirf(RegDirf01Tx)
        If RsFun = True Then
            GeraDependente = True
            Exit Function
        End If

    End Function

    Private Function fGeraRegInfOperPlanoPrivAssMed(ByVal pCodFornecedor As String) As Short

        'Geração do Registro REGISTROS SPO - Informações das Operadoras de Plano de Saúde
        'Retorno:       True (-1) --> Erro
        '               False (0) --> Operação efetuada com sucesso

        Dim NumReg As Short
        On Error GoTo TrataErro

        fGeraRegInfOperPlanoPrivAssMed = False

        RegDirf01Tx = "OPSE|"
        ' Reads the current row of dsethea, so that recordset must already be open and positioned.
        RegDirf01Tx = RegDirf01Tx & dsethea.Fields("prsCGCCompleto").Value & "|" 'CNPJ Inicial igual ao da Empresa pagadora cadastrada no Parâmetro de Empresa 1
        ' When P_EmpPrest is "000", the supplier name and ANS registry are looked up under company
        ' "000". Otherwise they are looked up under sCodEmp.
        If P_EmpPrest <> "000" Then
            RegDirf01Tx = RegDirf01Tx & CStr(oModObj.CR_fGetNomeFornecedor(sCodEmp, (pCodFornecedor))) & "|"
        Else
            RegDirf01Tx = RegDirf01Tx & CStr(oModObj.CR_fGetNomeFornecedor(P_EmpPrest, (pCodFornecedor))) & "|"
        End If
        'PONTEIRO EMPRESA PREST ASSIST MÉDICA
        If P_EmpPrest <> "000" Then
            RegDirf01Tx = RegDirf01Tx & oModObj.CR_fGetRegistroANSFornecedor(sCodEmp, pCodFornecedor) & "|"
        Else
            RegDirf01Tx = RegDirf01Tx & oModObj.CR_fGetRegistroANSFornecedor(P_EmpPrest, pCodFornecedor) & "|"
        End If

        NumReg = fGravaDirf(RegDirf01Tx)
        If NumReg = True Then
            fGeraRegInfOperPlanoPrivAssMed = True
            Exit Function
        End If

        ' Keeps the success path from falling into the error handler.
        Exit Function 'Sai da funçâo


TrataErro:

        Select Case oErr.CR_TrataErros((Err.Number), ErrorToString(), (0), "Geração DIRF - Inf. Operadora Plano Privado Ass. Médica")
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        fGeraRegInfOperPlanoPrivAssMed = True

    End Function

	Private Function fMontaProcUnif() As Short

        'Objetivo: Montar a variável de controle do proc. unificado
        'Foi criado o parametro de empresa = 30 para acertar a empresa principal e Prestador pelo parametro

		Dim sSql As String
		Dim i, j As Short
		Dim k, xFil As Short
		Dim RsParFilial As ADODB.Recordset

		Dim sNomeEmp As String
		Dim sNomeFil As String

		On Error GoTo MontaProcUnif_Error

        'Busca o parametro de empresa = 30
		sSql = "SELECT * FROM PARAMETRO_EMPRESA WHERE parEmpCodEmpresa = '" & Replace(HSIS.CodEmpresa, "'", "''") & "'"
        sSql = sSql & " AND parEmpNroSequencial = 30"
        sSql = sSql & " ORDER BY parEmpCodEmpresa ASC"
        RsParFilial = HSIS.BDConexao.Execute(sSql, , 0)

        ' A missing row, a null value and a blank value all give the same message and return True.
        If Not RsParFilial.EOF Then
            If Not IsDBNull(RsParFilial.Fields("parEmpConteudoParam").Value) Then
                If Trim(RsParFilial.Fields("parEmpConteudoParam").Value) <> "" Then
                    'Carrega o Cod da Empresa
                    sCodEmpUnif = Trim(RsParFilial.Fields("parEmpConteudoParam").Value)
                    'Busca o Nome da Empresa
                    sNomeEmp = oModObj.CR_fBuscaEmpNome(sCodEmpUnif)
                    If Trim(sNomeEmp) = "" Then
                        MsgBox6("Empresa indicada pelo Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
                        fMontaProcUnif = True
                        GoTo MontaProcUnif_Exit
                    End If
                Else 'Caso exista Parametro porém não tenha valor imputado.
                    MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
                    fMontaProcUnif = True
                    GoTo MontaProcUnif_Exit
                End If
            Else 'Caso exista Parametro porém não tenha valor imputado.
                MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
                fMontaProcUnif = True
                GoTo MontaProcUnif_Exit
            End If
        Else 'Caso não exista parametro de empresa = 30, exibe mensagem para cadastrar parametro.
            MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
            fMontaProcUnif = True
            GoTo MontaProcUnif_Exit
        End If

        sSql = "SELECT * FROM PARAMETRO_EMPRESA WHERE parEmpNroSequencial = 30"

        'Contém As Empresas Planos
        sSql = sSql & " AND parEmpConteudoParam='" & Replace(sCodEmpUnif, "'", "''") & "'"
        RsParFilial.Close()
        RsParFilial = Nothing
        RsParFilial = HSIS.BDConexao.Execute(sSql, , 0)

        k = 0
        Do While Not RsParFilial.EOF
			k = k + 1
			' Arrays are 1-based and grow one slot per row, so element 0 stays unused.
			ReDim Preserve tbEmpUnif(k)
			tbEmpUnif(k) = RsParFilial.Fields("parEmpCodEmpresa").Value
			RsParFilial.MoveNext()
		Loop

		If k = 0 Then
            MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
			fMontaProcUnif = True
			GoTo MontaProcUnif_Exit
		End If

		'Monta o vetor de empresa e filial
		sSql = "SELECT * FROM PARAMETRO_FILIAL WHERE"

		' Builds a parenthesised OR list. The k = 0 check above guarantees at least one term, so
		' the SQL is never "WHERE )".
		For i = 1 To UBound6(tbEmpUnif, 1)
				If i = 1 Then
					sSql = sSql & " (parFilCodEmpresa = '" & Replace(tbEmpUnif(i), "'", "''") & "'"
				Else
					sSql = sSql & " OR parFilCodEmpresa = '" & Replace(tbEmpUnif(i), "'", "''") & "'"
				End If

		Next
		sSql = sSql & ")"
		sSql = sSql & " AND parFilNroSequencial = 39"
		sSql = sSql & " ORDER BY parFilCodEmpresa, parFilNroFilial ASC"
		RsParFilial.Close()
		RsParFilial = Nothing
		RsParFilial = HSIS.BDConexao.Execute(sSql, , 0)

		If Not RsParFilial.EOF Then
			j = 0
			Do While Not RsParFilial.EOF
				If Not IsDBNull(RsParFilial.Fields("parFilConteudoParam").Value) Then
					If Trim(RsParFilial.Fields("parFilConteudoParam").Value) <> "" Then
						' The branch-name lookup receives only the branch number, so the unified
						' company, whose branch parameter 39 names, is set on oModObj first.
						oModObj.CR_CodEmpresa = sCodEmpUnif
						'Busca o Nome da Filial Nro 1, do contratante.
                        'Obs - O haxfil não é utilizado no programa, sendo assim não é alterado. A referencia mais antiga do parâmetro 39 é a empresa.
                        sNomeFil = oModObj.CR_fGetNomeFilial(CInt(RsParFilial.Fields("parFilConteudoParam").Value))
						If Trim(sNomeFil) = "" Then
                            MsgBox6("Filial indicada pelo Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica ('" & RsParFilial.Fields("parFilCodEmpresa").Value & "'-" & RsParFilial.Fields("parFilNroFilial").Value & ")")
							fMontaProcUnif = True
							GoTo MontaProcUnif_Exit
						End If
						j = j + 1
						ReDim Preserve tbEmp(j)
						ReDim Preserve tbFil(j)
						ReDim Preserve tbFilUni(j)
						tbEmp(j) = RsParFilial.Fields("parFilCodEmpresa").Value
						tbFil(j) = RsParFilial.Fields("parFilNroFilial").Value
						' tbEmp, tbFil and tbFilUni are parallel arrays that share index j. A
						' non-numeric parameter value fails the Short conversion and lands in the
						' error handler.
						tbFilUni(j) = RsParFilial.Fields("parFilConteudoParam").Value
					Else 'Caso exista Parametro porém não tenha valor imputado.
                        MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica ('" & RsParFilial.Fields("parFilCodEmpresa").Value & "'-" & RsParFilial.Fields("parFilNroFilial").Value & ")")
						fMontaProcUnif = True
						GoTo MontaProcUnif_Exit
					End If
				Else 'Caso exista Parametro porém não tenha valor imputado.
                    MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica ('" & RsParFilial.Fields("parFilCodEmpresa").Value & "'-" & RsParFilial.Fields("parFilNroFilial").Value & ")")
					fMontaProcUnif = True
					GoTo MontaProcUnif_Exit
				End If
				RsParFilial.MoveNext()
			Loop
		Else 'Caso não exista parametro de empresa = 39, exibe mensagem para cadastrar parametro.
            MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica")
			fMontaProcUnif = True
			GoTo MontaProcUnif_Exit
		End If

		' Success is set only after every check passes, so each early exit above returns True.
		fMontaProcUnif = False
MontaProcUnif_Exit:
		' Every path reaches this point, including the error handler, so the last recordset opened
		' is closed exactly here.
		If Not RsParFilial Is Nothing Then
            RsParFilial.Close()
		End If
		RsParFilial = Nothing
		sSql = ""
		Exit Function

MontaProcUnif_Error:
		Select Case oErr.CR_TrataErros((Err.Number), ErrorToString(), (0), "MontaProcUnificado")
			Case 4
				Resume
			Case 5
				Resume Next
		End Select
		fMontaProcUnif = True
		' Routes errors through the exit block so the recordset is still closed.
		Resume MontaProcUnif_Exit

	End Function
End Class
