' Builds the opening records 0000 and 0001 of a pipe-delimited MANAD file and saves each one
' through oMan. Record 0000 takes its header data from the current dsethd row, from the form's
' date fields, check boxes and option buttons, and from branch parameter lookups. Record 0001 is a
' fixed line. Both functions share form-level state: the running sequence number vrNrSeq and the
' counters TtReg0000, TtReg0001 and TtRegBl0. Each function returns -1 on a failed save or an
' unhandled error, and otherwise returns the Short default of 0.
Imports VBLibrary

Partial Friend Class fManadArqMg1002
	Inherits VBLibrary.VB6Form

	Private Function fGeraReg0000() As Short
		
		''''''''''''''''''''''''''''''''''''''
		'                                    '
		' Geracao do Registro 0000           '
		'                                    '
		''''''''''''''''''''''''''''''''''''''
		Dim Cod_Suframa As String
		Cod_Suframa = ""
		
		Dim vrData As Object
		vrData = Nothing
		On Error GoTo fGeraReg0000_Erro
		
		' Every field is cleared first so that values from an earlier call do not survive when a
		' dataset column is null. NIT is never filled and always goes out as 11 spaces.
		Reg0000.REG.Value = ""
		Reg0000.Nome = ""
		Reg0000.CNPJ.Value = ""
		Reg0000.CPF.Value = ""
		Reg0000.CEI.Value = ""
		Reg0000.NIT.Value = Space(11)
		Reg0000.UF.Value = ""
		Reg0000.IE = ""
		Reg0000.COD_MUN.Value = ""
		Reg0000.IM = ""
		Reg0000.SUFRAMA.Value = ""
		Reg0000.IND_CENTER.Value = ""
		Reg0000.DT_INI.Value = ""
		Reg0000.DT_FIN.Value = ""
		Reg0000.COD_VER.Value = ""
		Reg0000.COD_FIN.Value = ""
        Reg0000.IND_ED.Value = ""

		Reg0000.REG.Value = "0000"
		Reg0000.Nome = CR77LibLogin.HSIS.NomeEmpresa
		
        If Not IsDBNull(dsethd.Fields("filCGCCompleto").Value) Then
            Reg0000.CNPJ.Value = VB6Methods.Format6(dsethd.Fields("filCGCCompleto").Value, "00000000000000", 0, 0)
        End If
        ' An all-zero number counts as missing. For example, a stored 0 formats to fourteen zeros
        ' and is turned into 14 spaces, which keeps the field width.
        If Reg0000.CNPJ.Value = "00000000000000" Then
            Reg0000.CNPJ.Value = Space(14)
        End If

        If Not IsDBNull(dsethd.Fields("filCPFNumero").Value) Then
            Reg0000.CPF.Value = VB6Methods.Format6(dsethd.Fields("filCPFNumero").Value, "00000000000", 0, 0)
        End If
        If Reg0000.CPF.Value = "00000000000" Then
            Reg0000.CPF.Value = Space(11)
        End If

        ' When grpTipoRecolhimento is 2, CEI comes from the group column; in every other case it
        ' comes from the branch's own CEI column.
        If dsethd.Fields("grpTipoRecolhimento").Value = 2 Then
            If Not IsDBNull(dsethd.Fields("grpCodCeiRecolhCei").Value) Then
                Reg0000.CEI.Value = VB6Methods.Format6(dsethd.Fields("grpCodCeiRecolhCei").Value, "000000000000", 0, 0)
            End If
        Else
            If Not IsDBNull(dsethd.Fields("filCEINumero").Value) Then
                Reg0000.CEI.Value = VB6Methods.Format6(dsethd.Fields("filCEINumero").Value, "000000000000", 0, 0)
            End If
        End If
        If Reg0000.CEI.Value = "000000000000" Then
            Reg0000.CEI.Value = Space(12)
        End If

        If Not IsDBNull(dsethd.Fields("filEndEstado").Value) Then
            Reg0000.UF.Value = CStr(dsethd.Fields("filEndEstado").Value)
        End If
        If Not IsDBNull(dsethd.Fields("filInscrEstadual").Value) Then
            Reg0000.IE = CStr(dsethd.Fields("filInscrEstadual").Value)
        End If

        If Not IsDBNull(dsethd.Fields("filCodMunIBGE").Value) Then
            Reg0000.COD_MUN.Value = VB6Methods.Format6(Trim(CStr(dsethd.Fields("filCodMunIBGE").Value)), "00000", 0, 0)
        End If
        If Not IsDBNull(dsethd.Fields("filInscrMunicipal").Value) Then
            Reg0000.IM = CStr(dsethd.Fields("filInscrMunicipal").Value)
        End If

		CR77Lib.oModObj.CR_CodEmpresa = CR77LibLogin.HSIS.CodEmpresa
		Cod_Suframa = CR77Lib.oModObj.CR_fPesqPrFil(CInt(dsethd.Fields("FilNroFilial").Value), 70)
		' Pads or truncates SUFRAMA to exactly 9 characters. For example, "123" becomes "123"
		' followed by six spaces, and a longer code is cut to its first 9 characters.
		Reg0000.SUFRAMA.Value = Strings.Left(Trim(Cod_Suframa) & Space(9), 9)
		
		' The same branch lookup with parameter 71 supplies IND_CENTER, and Cod_Suframa is reused
		' to hold it.
		Cod_Suframa = CR77Lib.oModObj.CR_fPesqPrFil(CInt(dsethd.Fields("FilNroFilial").Value), 71)
		Reg0000.IND_CENTER.Value = Trim(Cod_Suframa)
		
		' If chkPagtoAnterior is checked, the start date is moved one month earlier before it is
		' written as ddmmyyyy.
		If chkPagtoAnterior.Value = 1 Then
			vrData = VB6VariantMethods.DateAdd6("m", -1, txeDataInicio.Text)
			Reg0000.DT_INI.Value = VB6Methods.Format6(Day(CDate(vrData)), "00", 0, 0) & VB6Methods.Format6(Month(CDate(vrData)), "00", 0, 0) & VB6Methods.Format6(Year(CDate(vrData)), "0000", 0, 0)
		Else
			Reg0000.DT_INI.Value = VB6Methods.Format6(Day(CDate(txeDataInicio.Text)), "00", 0, 0) & VB6Methods.Format6(Month(CDate(txeDataInicio.Text)), "00", 0, 0) & VB6Methods.Format6(Year(CDate(txeDataInicio.Text)), "0000", 0, 0)
		End If

		' If chkPagtoPosterior is checked, the end date is likewise moved one month later.
		If chkPagtoPosterior.Value = 1 Then 
			vrData = VB6VariantMethods.DateAdd6("m", 1, txeDataFinal.Text)
			Reg0000.DT_FIN.Value = VB6Methods.Format6(Day(CDate(vrData)), "00", 0, 0) & VB6Methods.Format6(Month(CDate(vrData)), "00", 0, 0) & VB6Methods.Format6(Year(CDate(vrData)), "0000", 0, 0)
		Else
			Reg0000.DT_FIN.Value = VB6Methods.Format6(Day(CDate(txeDataFinal.Text)), "00", 0, 0) & VB6Methods.Format6(Month(CDate(txeDataFinal.Text)), "00", 0, 0) & VB6Methods.Format6(Year(CDate(txeDataFinal.Text)), "0000", 0, 0)
		End If

		Reg0000.COD_VER.Value = "003"
		' The first option gives 61, the second gives 62, and 90 is used when neither of them is
		' selected.
		If opFinArq(0).Value = True Then
			Reg0000.COD_FIN.Value = "61"
		ElseIf opFinArq(1).Value = True Then 
			Reg0000.COD_FIN.Value = "62"
		Else
			Reg0000.COD_FIN.Value = "90"
		End If
        Reg0000.IND_ED.Value = "2"

		' The sequence number is raised before the save so that the key uses the new value.
		vrNrSeq = vrNrSeq + 1
		' The field order in this concatenation is the record layout, so fields must not be
		' reordered.
		Reg0000x = Reg0000.REG.Value & "|" & Reg0000.Nome & "|" & Reg0000.CNPJ.Value & "|" & Reg0000.CPF.Value & "|" & Reg0000.CEI.Value & "|" & Reg0000.NIT.Value
		Reg0000x = Reg0000x & "|" & Reg0000.UF.Value & "|" & Reg0000.IE & "|" & Reg0000.COD_MUN.Value & "|" & Reg0000.IM & "|" & Reg0000.SUFRAMA.Value
		Reg0000x = Reg0000x & "|" & Reg0000.IND_CENTER.Value & "|" & Reg0000.DT_INI.Value & "|" & Reg0000.DT_FIN.Value & "|" & Reg0000.COD_VER.Value
		Reg0000x = Reg0000x & "|" & Reg0000.COD_FIN.Value & "|" & Reg0000.IND_ED.Value
		
		With oMan
            .CodEmpresa = CR77LibLogin.HSIS.CodEmpresa
            .ChavePrincipal = "0000"
            .NroSequencia = vrNrSeq
            .ChaveAux1 = Reg0000.CNPJ.Value
            .ChaveAux2 = Reg0000.CEI.Value
            .ChaveAux3 = "1"
            .ChaveAux4 = "0"
            .RegParte1 = Reg0000x
            ' If BuscaLotac returns True, nothing is saved, the counters are unchanged and the
            ' sequence number is taken back.
            If .BuscaLotac = False Then
                .Salva(1)
                ' A nonzero Retorno returns -1 and leaves vrNrSeq already incremented.
                If .Retorno <> 0 Then
                    Return -1
                End If
                TtReg0000 = TtReg0000 + 1
                TtRegBl0 = TtRegBl0 + 1
            Else
                vrNrSeq = vrNrSeq - 1
            End If
        End With
		Exit Function
		
fGeraReg0000_Erro: 
        ' Retry reruns the failing statement and Ignore continues after it; any other answer
        ' returns -1.
        Select Case CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Geração MANAD Reg. 0000")
        Case MsgBoxResult.Retry
            Resume
        Case MsgBoxResult.Ignore
            Resume Next
        End Select
        Return -1
	End Function
	
	Private Function fGeraReg0001() As Short
		
		''''''''''''''''''''''''''''''''''''''
		'                                    '
		' Geracao do Registro 0001           '
		'                                    '
		''''''''''''''''''''''''''''''''''''''
		On Error GoTo fGeraReg0001_Erro
		
		' Unlike 0000, this record has no BuscaLotac check, so every call tries to save it.
		' IND_MOV is fixed at "0".
		vrNrSeq = vrNrSeq + 1
		Reg0001.REG.Value = "0001"
		Reg0001.IND_MOV.Value = "0"
		Reg0001x = Reg0001.REG.Value & "|" & Reg0001.IND_MOV.Value
		
		With oMan
            .CodEmpresa = CR77LibLogin.HSIS.CodEmpresa
            .ChavePrincipal = "0001"
            .NroSequencia = vrNrSeq
            .ChaveAux1 = "1"
            .ChaveAux2 = "1"
            .ChaveAux3 = "1"
            .ChaveAux4 = "0"
            .RegParte1 = Reg0001x
            .Salva(1)
            ' A failed save returns here, before either counter is incremented.
            If .Retorno <> 0 Then
                Return -1
            End If
        End With
		
		TtReg0001 = TtReg0001 + 1
		' TtRegBl0 is incremented for both 0000 and 0001.
		TtRegBl0 = TtRegBl0 + 1
		Exit Function
		
fGeraReg0001_Erro: 
        Select Case CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Geração MANAD Reg. 0001")
        Case MsgBoxResult.Retry
            Resume
        Case MsgBoxResult.Ignore
            Resume Next
        End Select
        Return -1
	End Function
End Class
