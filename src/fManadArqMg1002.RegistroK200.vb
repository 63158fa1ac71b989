' Builds MANAD K200 lines and supports them with two helpers: one fills a list box with person
' types from TIPO_PESSOA, and one strips leading zeros from a comma-decimal string. fGeraRegK200
' reads the current rows of dsethd and dset, several form checkboxes and the start date. It
' assembles a pipe-delimited line and hands it to oMan, stored under key K200 with the next
' sequence number. It shares form-level state through vrNrSeq, the totals TtRegK200 and TtRegBlK,
' and sK300ContaContabil. Every routine sends runtime errors to CR_TrataErros, whose result 4
' retries the failing statement and 5 skips it.
Imports VBLibrary.VB6Methods

Partial Friend Class fManadArqMg1002
	Inherits VBLibrary.VB6Form
	
''' <summary>
''' Appends one "code-denomination" item per TIPO_PESSOA row to pLstTpPess. pModo picks the filter:
''' 0 keeps rows with tppTipoFisJur = 1, 2 keeps every row, and 4 also requires tppPesFisCadastro =
''' 1. Any other mode leaves the query text empty.
''' </summary>
Private Sub sCarregaTpPess(ByRef pLstTpPess As VBLibrary.VB6ListBox, ByRef pModo As Short)
    Dim vSQL As String
    Dim pTipoPessoa As ADODB.Recordset
    Dim vQtd, vErro As Short
    
    On Error GoTo L1
    vSQL = ""
    Select Case pModo
        Case 0
            vSQL = "SELECT * FROM TIPO_PESSOA WHERE tppTipoFisJur = 1"
        Case 2
            vSQL = "SELECT * FROM TIPO_PESSOA"
        Case 4
            vSQL = "SELECT * FROM TIPO_PESSOA WHERE tppTipoFisJur = 1 and tppPesFisCadastro = 1"
    End Select

    pTipoPessoa = CR77LibLogin.HSIS.BDConexao.Execute(vSQL, , 0)
    vQtd = 0
    Do While Not pTipoPessoa.EOF
        pLstTpPess.AddItem(CStr(pTipoPessoa.Fields("tppCodTipoPessoa").Value & "-" & pTipoPessoa.Fields("tppDenominacao").Value), -1)
        vQtd = vQtd + 1
        ' Grows the form-level vtTpPess to index vQtd and keeps its earlier contents, so its upper
        ' bound tracks the number of items loaded.
        ReDim Preserve vtTpPess(vQtd)
        
        pTipoPessoa.MoveNext()
    Loop
L0:
    ' Shared exit for both the normal and the error paths; the Nothing test covers an error raised
    ' before Execute assigned the recordset.
    If (Not pTipoPessoa Is Nothing) Then pTipoPessoa.Close()
    pTipoPessoa = Nothing
    vSQL = ""
    Exit Sub
L1:
    ' Any result other than 4 or 5 falls through to L0, so the recordset is still closed.
    vErro = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Carga Tipos de Pessoa - RAIS")
    Select Case vErro
        Case 4
            Resume
        Case 5
            Resume Next
    End Select
    Resume L0
End Sub

''' <summary>
''' Drops leading zeros and keeps every character from the first non-zero one on. For example,
''' "000012,50" gives "12,50", and "000,00" gives "0,00" because a comma met before any other
''' character gets a "0" in front. A string of only zeros, or an empty one, yields an empty string.
''' </summary>
Private Function fAjustaValor(ByVal pValor As String) As String
	Dim vContC, vLen As Short
	Dim vBoolZero As Boolean
Dim vValor As String
	
	On Error GoTo L0
	
	' vBoolZero stays True only while every character seen so far is a zero.
	vBoolZero = True
	vValor = ""
	vLen = Len6(pValor)
    For vContC = 1 To vLen
		If Mid(pValor, vContC, 1) = "0" Then
			If Not vBoolZero Then
				vValor = vValor & Mid(pValor, vContC, 1)
			End If
		Else
			If Mid(pValor, vContC, 1) = "," Then
				If vValor = "" Then
                    vValor = vValor & "0" & Mid(pValor, vContC, 1)
                Else
                    vValor = vValor & Mid(pValor, vContC, 1)
                End If
			Else
				vValor = vValor & Mid(pValor, vContC, 1)
			End If
			vBoolZero = False
		End If
	Next vContC
	
fAjustaValor = vValor
	
Exit Function
L0: 
	Dim vErro As Short
	vErro = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Ajusta Valor")
	Select Case vErro
		Case 4
			Resume 
		Case 5
			Resume Next
	End Select
	
	' When the handler does not resume, the caller receives "0,00" instead of a partial result.
	fAjustaValor = "0,00"
End Function

''' <summary>
''' Writes at most one K200 line for the current rows. Returns 0 when the line is written or
''' skipped, and -1 when saving fails or an error is not resumed.
''' </summary>
Private Function fGeraRegK200() As Short
    Dim cta As String
    Dim vString As String
    Dim vRubrica, vCodRecebimento, ValorExcecao As String
    
    On Error GoTo L0
    
    vRubrica = ""
    vCodRecebimento = ""
    ValorExcecao = ""
    
    'K200 - IDENTIFICAÇÃO DE CONTAS CONTÁBEIS SEM MOVIMENTO NO PERÍODO
    RegK200.REG.Value = ""
    ' Every field is cleared first so that values from the previous call cannot remain when a
    ' source column is null this time.
    RegK200.DT_ATUALIZ.Value = ""
    RegK200.CNPJCEI = ""
    RegK200.COD_RUBRICA = ""
    RegK200.COD_LTC = ""
    RegK200.COD_CCUS = ""
    RegK200.COD_CTA = ""

    RegK200.REG.Value = "K200"
    ' Day, month and year are each zero-padded and concatenated as ddmmyyyy; day 5 of month 3
    ' gives "0503" followed by the four-digit year.
    RegK200.DT_ATUALIZ.Value = Format6(Day(CDate(txeDataInicio.Text)), "00", 0, 0) & Format6(Month(CDate(txeDataInicio.Text)), "00", 0, 0) & Format6(Year(CDate(txeDataInicio.Text)), "0000", 0, 0)
    ' Type "1" companies are identified by a 14-digit CNPJ, others by a 12-digit CEI; a null
    ' source leaves CNPJCEI empty.
    If dsethd.Fields("empTipoEmpresa").Value = "1" Then
        If Not IsDBNull(dsethd.Fields("filCGCCompleto").Value) Then RegK200.CNPJCEI = Format6(dsethd.Fields("filCGCCompleto").Value, "00000000000000", 0, 0)
    Else
        If Not IsDBNull(dsethd.Fields("filCEINumero").Value) Then RegK200.CNPJCEI = Format6(dsethd.Fields("filCEINumero").Value, "000000000000", 0, 0)
    End If

    ' Only the first checked option applies, in the order labour code, receipt code, person type.
    ' A null suffix column adds nothing to finCodigoRubrica.
    If chkRubricaMDO.Value = 1 Then
        If Not IsDBNull(dsethd.Fields("fihCodMaoObra").Value) Then vRubrica = CStr(dsethd.Fields("fihCodMaoObra").Value) Else vRubrica = ""
        RegK200.COD_RUBRICA = CStr(dset.Fields("finCodigoRubrica").Value) & vRubrica
    Else
        If chkRubricaCodReceb.Value = 1 Then
            If Not IsDBNull(dsethd.Fields("fihCodRecebimento").Value) Then vCodRecebimento = CStr(dsethd.Fields("fihCodRecebimento").Value) Else vCodRecebimento = ""
            RegK200.COD_RUBRICA = CStr(dset.Fields("finCodigoRubrica").Value) & vCodRecebimento
        Else
            If chkRubricaTpPessoa.Value = 1 Then
                If Not IsDBNull(dsethd.Fields("fihTipoPessoa").Value) Then ValorExcecao = CStr(dsethd.Fields("fihTipoPessoa").Value) Else ValorExcecao = ""
                RegK200.COD_RUBRICA = CStr(dset.Fields("finCodigoRubrica").Value) & ValorExcecao
            Else
                RegK200.COD_RUBRICA = CStr(dset.Fields("finCodigoRubrica").Value)
            End If
        End If
    End If
    If Not IsDBNull(dsethd.Fields("fihCodLotacao").Value) Then
        RegK200.COD_LTC = Trim(CStr(dsethd.Fields("fihCodLotacao").Value))
        ' chkAlternativa chooses between the alternative and the standard cost-centre lookup; both
        ' receive the untrimmed lotação code.
        If chkAlternativa.Value = -1 Then
            RegK200.COD_CCUS = CR77Lib.oModObj.CR_fGetCodCCustoAlt(CR77Lib.P_EmpLotac, CStr(dsethd.Fields("fihCodLotacao").Value))
        Else
            RegK200.COD_CCUS = CR77Lib.oModObj.CR_fGetCodCCusto(CR77Lib.P_EmpLotac, CStr(dsethd.Fields("fihCodLotacao").Value))
        End If
    End If
    
    
    cta = fGetContaAnalitica()
    ' A reply of "NÃO", in any letter case, produces no line, takes no sequence number and returns
    ' 0.
    If UCase(cta) = "NÃO" Then
    Else
        If CR77LibLogin.HSIS.CustomID = "CST0021" Then
            If CR77LibLogin.HSIS.CodEmpresa = "021" Or CR77LibLogin.HSIS.CodEmpresa = "022" Or CR77LibLogin.HSIS.CodEmpresa = "027" Or CR77LibLogin.HSIS.CodEmpresa = "028" Then
                ' Pads with zeros on the right and cuts to 18 characters, so "31101" becomes
                ' "31101" followed by thirteen zeros. Characters beyond position 18 are dropped.
                RegK200.COD_CTA = Strings.Left(cta & "000000000000000000", 18)
            Else
                RegK200.COD_CTA = cta
            End If
        Else
            RegK200.COD_CTA = cta
        End If

        If chkCtaCtblK300.Value = 1 Then
            ' Copies the final account, after any padding, into sK300ContaContabil.
            sK300ContaContabil = RegK200.COD_CTA
        End If
        If chkLotacTomador.Value = 1 Then
            vString = ""
            ' A prefix is added only for recolhimento codes 150 and 155. For type "1" companies,
            ' tipo 2 uses the recolhimento CEI. Tipo 3 uses the tomador's CNPJ or CEI, and only
            ' when it differs from the branch's own number. For example, a tomador CNPJ unequal to
            ' filCGCCompleto yields a 14-digit prefix.
            If dsethd.Fields("grpCodRecolhimento").Value = "150" Or dsethd.Fields("grpCodRecolhimento").Value = "155" Then
                If dsethd.Fields("empTipoEmpresa").Value = "1" Then
                    If dsethd.Fields("grpTipoRecolhimento").Value = 2 Then 'CEI
                        vString = Format6(dsethd.Fields("grpCodCeiRecolhCei").Value, "000000000000", 0, 0)
                    Else
                        If dsethd.Fields("grpTipoRecolhimento").Value = 3 Then 'GPS PJ-tomador
                            If dsethd.Fields("grpTipoEmpresaTomador").Value = 1 Then
                                If Format6(dsethd.Fields("filCGCCompleto").Value, "00000000000000", 0, 0) <> dsethd.Fields("grpCodCgcTomador").Value Then
                                    vString = Format6(dsethd.Fields("grpCodCgcTomador").Value, "00000000000000", 0, 0)
                                End If
                            Else
                                If Format6(dsethd.Fields("filCEINumero").Value, "000000000000", 0, 0) <> dsethd.Fields("grpCodCeiTomador").Value Then
                                    vString = Format6(dsethd.Fields("grpCodCeiTomador").Value, "000000000000", 0, 0)
                                End If
                            End If
                        End If
                    End If
                Else
                    ' For other companies, a null recolhimento CEI adds nothing, and a PJ tomador
                    ' CNPJ is prefixed without comparing it to the branch.
                    If dsethd.Fields("grpTipoRecolhimento").Value = 2 Then 'CEI
                        If Not IsDBNull(dsethd.Fields("grpCodCeiRecolhCei").Value) Then
                            If Format6(dsethd.Fields("filCEINumero").Value, "000000000000", 0, 0) <> dsethd.Fields("grpCodCeiRecolhCei").Value Then
                                vString = Format6(dsethd.Fields("grpCodCeiRecolhCei").Value, "000000000000", 0, 0)
                            End If
                        End If
                    Else
                        If dsethd.Fields("grpTipoRecolhimento").Value = 3 Then 'GPS PJ-tomador
                            If dsethd.Fields("grpTipoEmpresaTomador").Value = 1 Then
                                vString = Format6(dsethd.Fields("grpCodCgcTomador").Value, "00000000000000", 0, 0)
                            Else
                                If Format6(dsethd.Fields("filCEINumero").Value, "000000000000", 0, 0) <> dsethd.Fields("grpCodCeiTomador").Value Then
                                    vString = Format6(dsethd.Fields("grpCodCeiTomador").Value, "000000000000", 0, 0)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' When no case matched, vString is empty and COD_LTC stays as read.
            RegK200.COD_LTC = vString & RegK200.COD_LTC
        End If
        
        ' The number is taken before the BuscaLotac check and returned in the Else branch, so a
        ' skipped line leaves no gap in the sequence.
        vrNrSeq = vrNrSeq + 1
        
        RegK200x = RegK200.REG.Value & "|" & RegK200.DT_ATUALIZ.Value & "|" & RegK200.CNPJCEI _
        & "|" & RegK200.COD_RUBRICA & "|" & RegK200.COD_LTC _
        & "|" & RegK200.COD_CCUS & "|" & RegK200.COD_CTA
        
        With oMan
            .CodEmpresa = CR77LibLogin.HSIS.CodEmpresa
            
            .ChavePrincipal = "K200"
            .NroSequencia = vrNrSeq
            
            .ChaveAux1 = RegK200.CNPJCEI
            .ChaveAux2 = RegK200.COD_LTC
            .ChaveAux3 = RegK200.COD_RUBRICA
            .ChaveAux4 = "3"
            
            .RegParte1 = RegK200x

            If Not .BuscaLotac() Then
                .Salva(1)
                ' A non-zero Retorno returns -1 before the totals change, so TtRegK200 and
                ' TtRegBlK count only saved lines.
                If .Retorno <> 0 Then
                    fGeraRegK200 = -1
                    Exit Function
                Else
                    TtRegK200 = TtRegK200 + 1
                    TtRegBlK = TtRegBlK + 1
                End If
            Else
                vrNrSeq = vrNrSeq - 1
            End If

        End With
    End If

    fGeraRegK200 = 0
    Exit Function
L0:
    Dim vErro As Short
    vErro = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração MANAD Reg. K200")
    Select Case vErro
        Case 4
            Resume
        Case 5
            Resume Next
    End Select
    ' Reached when the handler neither retries nor skips; the caller sees -1, the same as for a
    ' failed save.
    fGeraRegK200 = -1
End Function

End Class
