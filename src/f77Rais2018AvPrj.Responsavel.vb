' Builds and writes a fixed-layout type-0 record, which identifies the responsible party for the
' RAIS file, and configures the lookup picklists used on the form. fGeraReg0 reads the current row
' of dsetrai and many form controls, fills the fields of Reg0, joins them into Reg0Tx and hands
' that text to fGravaRAIS(0). It shares form-level state with other routines: the counters
' vrRegDisq and vrNrSeq, the buffers Reg0 and Reg0Tx, RsFun and UltTipo. dsetrai must already be
' positioned on the row of the establishment being reported before fGeraReg0 is called.
Imports ADODB
Imports CR77Misc
Imports LibProc77
Imports VB = Microsoft.VisualBasic

Imports VBLibrary
Imports CR_URLCheck

Partial Friend Class f77Rais2018AvPrj
	Inherits VBLibrary.VB6Form

#Region "Código gerado pelo Windows Form Designer "



#End Region




    ''' <summary>
    ''' Index chooses the lookup. Only cases 0, 1 and 4 set a title and source; any other index
    ''' activates PL1 with just the connection, the SQL type and the index set.
    ''' </summary>
    Private Sub cmdPLst_Click(ByRef Index As Short)
        Me.MousePointer = VBLibrary.VBRUN.MousePointerConstants.vbHourglass
        PL1.DBClasse = CR77LibLogin.HSIS.BDClasse
        PL1.DBConexao = CR77LibLogin.HSIS.BDConexao
        ' SQL is the default type. Cases 0 and 1 switch it to a plain table lookup.
        PL1.Tipo = CRPLst80.crEnumTipoPickList.crPLSql
        PL1.Indice = Index
        Select Case Index
            Case 0
                PL1.Tipo = CRPLst80.crEnumTipoPickList.crPLTabela
                PL1.Titulo = "Raça/Cor"
                PL1.Sql = "RACACOR"
            Case 1
                PL1.Tipo = CRPLst80.crEnumTipoPickList.crPLTabela
                PL1.Titulo = "Estados"
                PL1.Sql = "ESTADO"
            Case 4
                PL1.Tipo = CRPLst80.crEnumTipoPickList.crPLSql
                PL1.Titulo = "Grupos de Rubricas"
                PL1.Campo1 = "grpCodGrupo"
                PL1.Campo2 = "grpDenominacao"
                ' Each single quote in the company code is doubled so it stays inside the SQL
                ' literal; for example A'B becomes 'A''B'.
                PL1.Sql = "GRUPO WHERE grpCodEmpresa='" & Replace(CR77Lib.P_EmpRubrica, "'", "''") & "'"
                PL1.SqlOrdCod = "ORDER BY grpCodGrupo ASC"
        End Select
        PL1.Ativa()
    End Sub

    Private Function fGeraReg0() As Short
        On Error GoTo TrataErro

        Dim iRet As Short

        ' Both counters rise once per call, even if a later step fails. vrNrSeq becomes the
        ' six-digit sequence, so 7 gives "000007".
        vrRegDisq = vrRegDisq + 1

        vrNrSeq = vrNrSeq + 1

        Reg0.Rais00NumSeq.Value = VB6Methods.Format6(vrNrSeq, "000000")

        'CNPJ/CEI da Empresa Matriz ou da Filial Apurada:
        If opTpProc(0).Value Then
            '1-CNPJ
            If dsetrai.Fields("empTipoEmpresa").Value = "1" Then
                ' With opTpProc(0) set and empTipoEmpresa "1", the CNPJ is used. Otherwise CEI is
                ' preferred over CAEPF, and the field is left empty if both are null or blank.
                Reg0.Rais00Cgc.Value = VB6Methods.Format6(dsetrai.Fields("filCGCCompleto").Value, "00000000000000")
            Else
                'Pode ser o CAEPF ou o CEI
                If Not IsDBNull(dsetrai.Fields("filCEINumero").Value) AndAlso Trim(CStr(dsetrai.Fields("filCEINumero").Value)) <> "" Then
                    'funcionario possui CEI
                    Reg0.Rais00Cgc.Value = VB6Methods.Format6(dsetrai.Fields("filCEINumero").Value, "00000000000000")
                Else
                    If Not IsDBNull(dsetrai.Fields("filCAEPFNumero").Value) AndAlso Trim(CStr(dsetrai.Fields("filCAEPFNumero").Value)) <> "" Then
                        Reg0.Rais00Cgc.Value = VB6Methods.Format6(dsetrai.Fields("filCAEPFNumero").Value, "00000000000000")
                    Else
                        Reg0.Rais00Cgc.Value = ""
                    End If
                End If

            End If
        Else
            ' In the other mode the CNPJ comes first, then CEI, then CAEPF. Null or blank values
            ' are skipped.
            If Not IsDBNull(dsetrai.Fields("filCGCCompleto").Value) AndAlso Trim(CStr(dsetrai.Fields("filCGCCompleto").Value)) <> "" Then
                Reg0.Rais00Cgc.Value = VB6Methods.Format6(dsetrai.Fields("filCGCCompleto").Value, "00000000000000")
            Else
                If Not IsDBNull(dsetrai.Fields("filCEINumero").Value) AndAlso Trim(CStr(dsetrai.Fields("filCEINumero").Value)) <> "" Then
                    'funcionario possui CEI
                    Reg0.Rais00Cgc.Value = VB6Methods.Format6(dsetrai.Fields("filCEINumero").Value, "00000000000000")
                Else
                    If Not IsDBNull(dsetrai.Fields("filCAEPFNumero").Value) AndAlso Trim(CStr(dsetrai.Fields("filCAEPFNumero").Value)) <> "" Then
                        Reg0.Rais00Cgc.Value = VB6Methods.Format6(dsetrai.Fields("filCAEPFNumero").Value, "00000000000000")
                    Else
                        Reg0.Rais00Cgc.Value = ""
                    End If
                End If
            End If
        End If

        Reg0.Rais00Prefixo.Value = "00"
        Reg0.Rais00Tipo.Value = "0"     '0-Registro Tipo-0
        Reg0.Rais00IndResp.Value = "1"  '1-Informações prestadas pelo responsável pelo estabelecimento
        'TP Inscr do Responsável para contato
        If opTpPess(0).Value Then
            Reg0.Rais00TpInscrResp.Value = "1" 'CNPJ
            ' Prefixing zeros and keeping the right 14 characters left-pads the value to a fixed
            ' width; "123" gives "00000000000123", and longer values lose their leftmost
            ' characters. The same pattern sets the widths of the CEP, municipality, phone and CPF
            ' fields below.
            Reg0.Rais00InscrResp.Value = Strings.Right("00000000000000" & CRLib80.CRBiblioteca.GetTextBoxValue(txeCGC), 14)
        ElseIf opTpPess(1).Value Then
            Reg0.Rais00TpInscrResp.Value = "3" 'CEI
            Reg0.Rais00InscrResp.Value = Strings.Right("00000000000000" & CRLib80.CRBiblioteca.GetTextBoxValue(txeCEI), 14)
        ElseIf (opTpPess(2).Value) Then
            Reg0.Rais00TpInscrResp.Value = "4" 'CAEPF
            Reg0.Rais00InscrResp.Value = Strings.Right("00000000000000" & CR77Lib.oModObj.GetTextBoxValue(txeCPF), 14)
        Else
            ' If no person-type option is selected, the code uses type 4 and the CPF box, the same
            ' as option 2.
            Reg0.Rais00TpInscrResp.Value = "4" 'Na dúvida, CAEPF - Cadastro de Atividade Econômica da Pessoa Física
            Reg0.Rais00InscrResp.Value = Strings.Right("00000000000000" & (CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF)), 14)
        End If
        Reg0.Rais00NomeResp.Value = CR77Lib.oLib.CR_fEliminaAcentos(txNomeResp.Text, True)
        Reg0.Rais00EndResp.Value = CR77Lib.oLib.CR_fEliminaAcentos(txEndRua.Text, True)
        Reg0.Rais00EndNroResp.Value = Strings.Right(("000000" & txEndNumero.Text), 6)
        Reg0.Rais00EndComplResp.Value = CR77Lib.oLib.CR_fEliminaAcentos(txEndComplem.Text, True)
        Reg0.Rais00BaiResp.Value = CR77Lib.oLib.CR_fEliminaAcentos(txEndBairro.Text, True)
        Reg0.Rais00CepResp.Value = Strings.Right("00000000" & CRLib80.CRBiblioteca.GetTextBoxValue(txeEndCep), 8)
        Reg0.Rais00CdMunResp.Value = Strings.Right("0000000" & CRLib80.CRBiblioteca.GetTextBoxValue(txeCodMunIBGE), 7)
        Reg0.Rais00NmMun.Value = CR77Lib.oLib.CR_fEliminaAcentos(txEndCidade.Text, True)
        Reg0.Rais00UFResp.Value = txEndEstado.Text
        ' Only the last two characters of a longer DDD are kept, so "011" becomes "11". Shorter
        ' values pass through unpadded.
        If VB6Methods.Len6(DDDTelefone) > 2 Then
            Reg0.Rais00DDDTelFax.Value = Strings.Right(DDDTelefone, 2)
        Else
            Reg0.Rais00DDDTelFax.Value = DDDTelefone
        End If
        Reg0.Rais00NroTelFax.Value = Strings.Right("000000000" & NroTelefone, 9)
        'Rais Original ou Retificadora
		If opRaisRetif(0).Value Then
			'Rais Original
			Reg0.Rais00Retifica.Value = "2"
			' An original return zero-fills the rectification date (8 characters) and the receipt
			' field (12 characters) so the fixed positions still line up.
			Reg0.Rais00DtRetif.Value = VB6Methods.String6(8, "0")
			Reg0.Rais00CreaRetif.Value = VB6Methods.String6(12, "0")
		Else
			'Rais Retificadora
			Reg0.Rais00Retifica.Value = "1"
			' The date is rebuilt as DDMMYYYY; 5 March 2019 gives "05032019". Text that CDate
			' cannot parse raises an error and jumps to TrataErro.
			Reg0.Rais00DtRetif.Value = VB6Methods.Format6(Day(CDate(txeDtRetif.Text)), "00") & VB6Methods.Format6(Month(CDate(txeDtRetif.Text)), "00") & VB6Methods.Format6(Year(CDate(txeDtRetif.Text)), "0000")
			Reg0.Rais00CreaRetif.Value = Strings.Right("000000000000" & txCreaRetif.Text, 12)
		End If
		Reg0.Rais00DtGeracao.Value = VB6Methods.Format6(Day(CDate(txeDtGeracao.Text)), "00") & VB6Methods.Format6(Month(CDate(txeDtGeracao.Text)), "00") & VB6Methods.Format6(Year(CDate(txeDtGeracao.Text)), "0000")
        Reg0.Rais00EmailResp.Value = txEmailResp.Text
        Reg0.Rais00Responsavel.Value = CR77Lib.oLib.CR_fEliminaAcentos(txNomeResp.Text, True)
        Reg0.Rais00Fill01.Value = Space(24)
        Reg0.Rais00CpfRespEntrega.Value = Strings.Right("00000000000" & CRLib80.CRBiblioteca.GetTextBoxValue(txeCpfRespEntrega), 11)
        Reg0.Rais00DtNascResp.Value = CRLib80.CRBiblioteca.GetTextBoxValue(txeDtNascResp)
        Reg0.Rais00Fill02.Value = Space(191)
        Reg0.Rais00UltPos.Value = "1"

        ' The concatenation order, not the assignment order, sets the record layout. InscrResp
        ' comes before TpInscrResp, and CreaRetif follows CpfRespEntrega. Reordering these lines
        ' shifts every later position.
        Reg0Tx = Reg0.Rais00NumSeq.Value & Reg0.Rais00Cgc.Value & Reg0.Rais00Prefixo.Value
        Reg0Tx = Reg0Tx & Reg0.Rais00Tipo.Value & Reg0.Rais00IndResp.Value & Reg0.Rais00InscrResp.Value
        Reg0Tx = Reg0Tx & Reg0.Rais00TpInscrResp.Value & Reg0.Rais00NomeResp.Value
        Reg0Tx = Reg0Tx & Reg0.Rais00EndResp.Value & Reg0.Rais00EndNroResp.Value
        Reg0Tx = Reg0Tx & Reg0.Rais00EndComplResp.Value & Reg0.Rais00BaiResp.Value
        Reg0Tx = Reg0Tx & Reg0.Rais00CepResp.Value
        Reg0Tx = Reg0Tx & Reg0.Rais00CdMunResp.Value & Reg0.Rais00NmMun.Value
        Reg0Tx = Reg0Tx & Reg0.Rais00UFResp.Value & Reg0.Rais00DDDTelFax.Value & Reg0.Rais00NroTelFax.Value
        Reg0Tx = Reg0Tx & Reg0.Rais00Retifica.Value
        Reg0Tx = Reg0Tx & Reg0.Rais00DtRetif.Value & Reg0.Rais00DtGeracao.Value & Reg0.Rais00EmailResp.Value
        Reg0Tx = Reg0Tx & Reg0.Rais00Responsavel.Value & Reg0.Rais00Fill01.Value
        Reg0Tx = Reg0Tx & Reg0.Rais00CpfRespEntrega.Value & Reg0.Rais00CreaRetif.Value
        Reg0Tx = Reg0Tx & Reg0.Rais00DtNascResp.Value
        Reg0Tx = Reg0Tx & Reg0.Rais00Fill02.Value & Reg0.Rais00UltPos.Value

        ' A result of -1 from the writer is returned as failure, and UltTipo is left unchanged.
        RsFun = fGravaRAIS(0)
		If RsFun = -1 Then
			fGeraReg0 = -1
			Exit Function
        End If

        ' UltTipo is set only after a successful write, which marks that a type-0 record was the
        ' last one written.
        UltTipo = 0

        fGeraReg0 = 0

        Exit Function
TrataErro:
        ' A return of 4 from the error handler retries the failing statement, and 5 resumes at the
        ' next one. Any other value makes the function return -1.
        iRet = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração RAIS: Reg-0")
        If iRet = 4 Then
            Resume
        ElseIf iRet = 5 Then
            Resume Next
        End If

        fGeraReg0 = -1
    End Function

End Class
