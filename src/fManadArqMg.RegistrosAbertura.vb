' Builds the opening and closing lines of blocks 0 and K of the MANAD text file. Each generator
' fills a record structure, joins its fields with "|", and hands the line to oMan with a main key,
' a sequence number and auxiliary keys before calling Salva(1). All generators share form-level
' state: vrNrSeq orders every saved line, and TtRegBl0/TtRegBlK count the lines written per block.
' The 0990 and K990 closers copy those counts into their own lines, so they must run after every
' other record of their block. A generator returns -1 when oMan reports Retorno or the error
' handler gives up, and 0 otherwise.
Imports CR77LibLogin

Imports VB = Microsoft.VisualBasic
Partial Friend Class fManadArqMg
	Inherits VBLibrary.VB6Form

    ''' <summary>
    ''' Closes block K. It counts itself in TtRegBlK before copying the total. With K001 and 10
    ''' detail lines already counted, TtRegBlK goes from 11 to 12 and the line reads "K990|12". The
    ''' counters rise before saving, so a failed save still leaves them raised.
    ''' </summary>
    Private Function fGeraRegK990() As Short
        On Error GoTo Erro_fGeraRegK990

        vrNrSeq = vrNrSeq + 1

        TtRegK990 = TtRegK990 + 1

        TtRegBlK = TtRegBlK + 1

        With RegK990
            .REG.Value = "K990"
            .QTD_LIN_K = TtRegBlK
        End With

        RegK990x = RegK990.REG.Value & "|" & RegK990.QTD_LIN_K

        With oMan
            .CodEmpresa = ZENTATRA.CodEmpresa
            .ChavePrincipal = "K990"
            .NroSequencia = vrNrSeq

            .ChaveAux1 = "1"
            .ChaveAux2 = "1"
            .ChaveAux3 = "1"
            ' Block K lines pass "3" here, while the block 0 lines in this file pass "0".
            .ChaveAux4 = "3"

            .RegParte1 = RegK990x

            Call .Salva(1)

            ' A true Retorno after Salva is treated as failure, and the function returns -1 at
            ' once.
            If .Retorno Then
                Return -1
            End If

        End With


        Exit Function

Erro_fGeraRegK990:
        ' The handler's answer decides what happens next: 4 retries the failing statement and 5
        ' skips it. That answer stays as the function result, and any other answer ends with -1.
        fGeraRegK990 = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração MANAD Reg. K990")
        Select Case fGeraRegK990
            Case 4 : Resume
            Case 5 : Resume Next
        End Select

        Return -1

    End Function

    ''' <summary>
    ''' Resets every RegK250 field to an empty string, so a refill starts from blank values. Some
    ''' fields are set through .Value and others directly, matching how each member is declared.
    ''' </summary>
    Private Sub sInicializaK250()

        With RegK250
            .REG.Value = ""
            .CNPJ.Value = ""
            .IND_FL.Value = ""
            .COD_LTC = ""
            .COD_REG_TRAB = ""
            .DT_COMP.Value = ""
            .DT_PGTO.Value = ""
            .COD_CBO.Value = ""
            .DESC_CARGO = ""
            .QTD_DEP_IR = ""
            .QTD_DEP_SF = ""
            .VL_BASE_IRRF = ""
            .VL_BASE_PS = ""

        End With


    End Sub

    ''' <summary>
    ''' Resets every RegK300 field to an empty string, in the same way as the K250 reset.
    ''' </summary>
    Private Sub sInicializaK300()

        With RegK300
            .REG.Value = ""
            .CNPJ.Value = ""
            .IND_FL.Value = ""
            .COD_REG_TRAB = ""
            .DT_COMP.Value = ""
            .COD_RUBRICA = ""
            .VL_PROV_DESC = ""
            .IND_PROV_DESC.Value = ""
            .IND_BASE_IRRF.Value = ""
            .IND_BASE_PS.Value = ""

        End With


    End Sub
    ''' <summary>
    ''' Writes the 0100 line for the responsible contact, taking every field from the form's text
    ''' boxes. Both service dates are rebuilt as ddmmyyyy: day 5 and month 3 give "0503", followed
    ''' by the four-digit year.
    ''' </summary>
    Private Function fGeraReg0100() As Short
        On Error GoTo Erro_fGeraReg0100

        vrNrSeq = vrNrSeq + 1

        With Reg0100
            .REG.Value = "0100"
            .EMP_TEC = txNomeResp.Text
            .Cargo = txCargo.Text
            ' CDate fails on empty or unparseable text, which sends control to the error handler.
            .DT_INI_SERV_INF.Value = VBLibrary.VB6Methods.Format6(VB.Day(CDate(txeDtIniServ.Text)), "00", 0, 0) & VBLibrary.VB6Methods.Format6(VB.Month(CDate(txeDtIniServ.Text)), "00", 0, 0) & VBLibrary.VB6Methods.Format6(VB.Year(CDate(txeDtIniServ.Text)), "0000", 0, 0)
            .DT_FIM_SERV_INF.Value = VBLibrary.VB6Methods.Format6(VB.Day(CDate(txeDtFimServ.Text)), "00", 0, 0) & VBLibrary.VB6Methods.Format6(VB.Month(CDate(txeDtFimServ.Text)), "00", 0, 0) & VBLibrary.VB6Methods.Format6(VB.Year(CDate(txeDtFimServ.Text)), "0000", 0, 0)
            ' The numbers are zero-padded to 14 digits for CNPJ and 11 for CPF, so 123 becomes
            ' "00000000000123" in the CNPJ field.
            .CNPJ.Value = VBLibrary.VB6Methods.Format6(CRLib80.CRBiblioteca.GetTextBoxValue(txeCGC), "00000000000000", 0, 0)
            .CPF.Value = VBLibrary.VB6Methods.Format6(CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF), "00000000000", 0, 0)
            .FONE = txTelefone.Text
            .Fax = txFax.Text
            .Email = txEmailResp.Text

        End With

        ' The fields are joined in the fixed order of the record layout. An empty text box still
        ' leaves its "|" slot, so field positions never shift.
        Reg0100x = Reg0100.REG.Value & "|" & Reg0100.EMP_TEC & "|" & Reg0100.Cargo & "|" & Reg0100.DT_INI_SERV_INF.Value & "|" & Reg0100.DT_FIM_SERV_INF.Value
        Reg0100x = Reg0100x & "|" & Reg0100.CNPJ.Value & "|" & Reg0100.CPF.Value & "|" & Reg0100.FONE & "|" & Reg0100.Fax & "|" & Reg0100.Email

        With oMan
            .CodEmpresa = ZENTATRA.CodEmpresa
            .ChavePrincipal = "0100"
            .NroSequencia = vrNrSeq

            .ChaveAux1 = "1"
            .ChaveAux2 = "1"
            .ChaveAux3 = "1"
            .ChaveAux4 = "0"

            .RegParte1 = Reg0100x

            Call .Salva(1)

            If .Retorno Then
                Return -1
            End If

        End With

        ' These counters rise only after a successful save, so a rejected 0100 is not included in
        ' the 0990 total. vrNrSeq, however, has already advanced.
        TtReg0100 = TtReg0100 + 1

        TtRegBl0 = TtRegBl0 + 1


        Exit Function

Erro_fGeraReg0100:
        fGeraReg0100 = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração MANAD Reg. 0100")
        Select Case fGeraReg0100
            Case 4 : Resume
            Case 5 : Resume Next
        End Select

        Return -1

    End Function


    ''' <summary>
    ''' Closes block 0 the same way K990 closes block K. It counts itself first, so after 0000, 0001
    ''' and 0100 the line reads "0990|4".
    ''' </summary>
    Private Function fGeraReg0990() As Short
        On Error GoTo Erro_fGeraReg0990

        vrNrSeq = vrNrSeq + 1

        TtReg0990 = TtReg0990 + 1

        TtRegBl0 = TtRegBl0 + 1

        With Reg0990
            .REG.Value = "0990"
            .QTD_LIN_0 = TtRegBl0
        End With

        Reg0990x = Reg0990.REG.Value & "|" & Reg0990.QTD_LIN_0

        With oMan
            .CodEmpresa = ZENTATRA.CodEmpresa
            .ChavePrincipal = "0990"
            .NroSequencia = vrNrSeq

            .ChaveAux1 = "1"
            .ChaveAux2 = "1"
            .ChaveAux3 = "1"
            .ChaveAux4 = "0"

            .RegParte1 = Reg0990x

            Call .Salva(1)

            If .Retorno Then
                Return -1
            End If

        End With


        Exit Function

Erro_fGeraReg0990:
        fGeraReg0990 = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração MANAD Reg. 0990")
        Select Case fGeraReg0990
            Case 4 : Resume
            Case 5 : Resume Next
        End Select

        Return -1


    End Function

    ''' <summary>
    ''' Opens block K with IND_MOV always "0", whatever data follows.
    ''' </summary>
    Private Function fGeraRegK001() As Short
        On Error GoTo Erro_fGeraRegK001

        vrNrSeq = vrNrSeq + 1

        With RegK001
            .REG.Value = "K001"
            .IND_MOV.Value = "0"

        End With

        RegK001x = RegK001.REG.Value & "|" & RegK001.IND_MOV.Value

        With oMan
            .CodEmpresa = ZENTATRA.CodEmpresa
            .ChavePrincipal = "K001"
            .NroSequencia = vrNrSeq

            .ChaveAux1 = "1"
            .ChaveAux2 = "1"
            .ChaveAux3 = "1"
            .ChaveAux4 = "3"

            .RegParte1 = RegK001x

            Call .Salva(1)

            If .Retorno Then
                Return -1
            End If

        End With

        ' The counters are updated only after Salva succeeds, unlike in K990.
        TtRegK001 = TtRegK001 + 1

        TtRegBlK = TtRegBlK + 1

        Exit Function

Erro_fGeraRegK001:
        fGeraRegK001 = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração MANAD Reg. K001")
        Select Case fGeraRegK001
            Case 4 : Resume
            Case 5 : Resume Next
        End Select

        Return -1

    End Function

    ''' <summary>
    ''' Writes the 0000 header for the branch in dsethd. At most one line is written per distinct
    ''' CNPJ; a repeated CNPJ returns 0 with nothing saved.
    ''' </summary>
    Private Function fGeraReg0000() As Short
        Dim vI As Short, Cod_Suframa As String = ""

        On Error GoTo Erro_fGeraReg0000

        ' Every field is cleared first, so a null database column leaves an empty field instead of
        ' a value left over from an earlier branch.
        With Reg0000
            .REG.Value = ""
            .Nome = ""
            .CNPJ.Value = ""
            .CPF.Value = ""
            .CEI.Value = ""
            .NIT.Value = ""
            .UF.Value = ""
            .IE = ""
            .COD_MUN.Value = ""
            .IM = ""
            .SUFRAMA.Value = ""
            .IND_CENTER.Value = ""
            .DT_INI.Value = ""
            .DT_FIN.Value = ""
            .COD_VER.Value = ""
            .COD_FIN.Value = ""
            .IND_ED.Value = ""

            .REG.Value = "0000"
            .Nome = ZENTATRA.NomeEmpresa
            If Not IsDBNull(dsethd.Fields("filCGCCompleto").Value) Then .CNPJ.Value = VBLibrary.VB6Methods.Format6(dsethd.Fields("filCGCCompleto").Value, "00000000000000", 0, 0)
            If Not IsDBNull(dsethd.Fields("filCPFNumero").Value) Then .CPF.Value = VBLibrary.VB6Methods.Format6(dsethd.Fields("filCPFNumero").Value, "00000000000", 0, 0)
            If Not IsDBNull(dsethd.Fields("filCEINumero").Value) Then .CEI.Value = VBLibrary.VB6Methods.Format6(dsethd.Fields("filCEINumero").Value, "000000000000", 0, 0)
            If Not IsDBNull(dsethd.Fields("filEndEstado").Value) Then .UF.Value = dsethd.Fields("filEndEstado").Value
            If Not IsDBNull(dsethd.Fields("filInscrEstadual").Value) Then .IE = dsethd.Fields("filInscrEstadual").Value
            ' The code is trimmed, then shaped with the five-digit zero mask.
            If Not IsDBNull(dsethd.Fields("filCodMunIBGE").Value) Then .COD_MUN.Value = VBLibrary.VB6Methods.Format6(VB.Trim(dsethd.Fields("filCodMunIBGE").Value), "00000", 0, 0)
            If Not IsDBNull(dsethd.Fields("filInscrMunicipal").Value) Then .IM = dsethd.Fields("filInscrMunicipal").Value

            CR77Lib.oModObj.CR_CodEmpresa = ZENTATRA.CodEmpresa

            Cod_Suframa = CR77Lib.oModObj.CR_fPesqPrFil(dsethd.Fields("FilNroFilial").Value, 70) '70    Número da Inscrição SUFRAMA
            ' Padding with nine spaces and then cutting to nine characters gives a fixed width:
            ' "12345" becomes "12345" plus four spaces, and longer values are truncated.
            .SUFRAMA.Value = VB.Left(VB.Trim(Cod_Suframa) & Space(9), 9)

            Cod_Suframa = CR77Lib.oModObj.CR_fPesqPrFil(dsethd.Fields("FilNroFilial").Value, 71) '71    Indica Centro
            .IND_CENTER.Value = VB.Trim(Cod_Suframa)

            .DT_INI.Value = VBLibrary.VB6Methods.Format6(VB.Day(CDate(txeDataInicio.Text)), "00", 0, 0) & VBLibrary.VB6Methods.Format6(VB.Month(CDate(txeDataInicio.Text)), "00", 0, 0) & VBLibrary.VB6Methods.Format6(VB.Year(CDate(txeDataInicio.Text)), "0000", 0, 0)
            .DT_FIN.Value = VBLibrary.VB6Methods.Format6(VB.Day(CDate(txeDataFinal.Text)), "00", 0, 0) & VBLibrary.VB6Methods.Format6(VB.Month(CDate(txeDataFinal.Text)), "00", 0, 0) & VBLibrary.VB6Methods.Format6(VB.Year(CDate(txeDataFinal.Text)), "0000", 0, 0)

            .COD_VER.Value = "002"

            ' The first option button gives 61 and the second gives 62. When neither is selected,
            ' 90 is used.
            If opFinArq(0).Value = True Then
                .COD_FIN.Value = "61"
            ElseIf opFinArq(1).Value = True Then
                .COD_FIN.Value = "62"
            Else
                .COD_FIN.Value = "90"
            End If

            .IND_ED.Value = "1"


            ' On the first call the array gets only index 0, which is never filled. Stored CNPJs
            ' live at indices 1 to NroCnpj, which is why the search loop starts at 1.
            If NroCnpj = 0 Then
                ReDim Preserve vtCNPJ(0)
            End If

            'Vericar se CNPJ ja foi utilizado
            For vI = 1 To VBLibrary.VB6ArrayMethods.UBound6(vtCNPJ, 1)
                ' A duplicate leaves before vrNrSeq moves. To the caller, this 0 looks the same as
                ' a successful save.
                If vtCNPJ(vI) = Reg0000.CNPJ.Value Then
                    Return 0
                End If
            Next

            ' The sequence number is taken only after the duplicate check has passed.
            vrNrSeq = vrNrSeq + 1

            ' The CNPJ is remembered before saving. Even when BuscaLotac finds an existing entry
            ' or Salva fails, later calls with this CNPJ are skipped.
            NroCnpj = NroCnpj + 1
            ReDim Preserve vtCNPJ(NroCnpj)
            vtCNPJ(NroCnpj) = Reg0000.CNPJ.Value

            Reg0000x = Reg0000.REG.Value & "|" & Reg0000.Nome & "|" & Reg0000.CNPJ.Value & "|" & Reg0000.CPF.Value & "|" & Reg0000.CEI.Value & "|" & Reg0000.NIT.Value
            Reg0000x = Reg0000x & "|" & Reg0000.UF.Value & "|" & Reg0000.IE & "|" & Reg0000.COD_MUN.Value & "|" & Reg0000.IM & "|" & Reg0000.SUFRAMA.Value
            Reg0000x = Reg0000x & "|" & Reg0000.IND_CENTER.Value & "|" & Reg0000.DT_INI.Value & "|" & Reg0000.DT_FIN.Value & "|" & Reg0000.COD_VER.Value
            Reg0000x = Reg0000x & "|" & Reg0000.COD_FIN.Value & "|" & Reg0000.IND_ED.Value

            With oMan
                .CodEmpresa = ZENTATRA.CodEmpresa
                .ChavePrincipal = "0000"
                .NroSequencia = vrNrSeq

                .ChaveAux1 = Reg0000.CNPJ.Value
                .ChaveAux2 = "1"
                .ChaveAux3 = "1"
                .ChaveAux4 = "0"

                .RegParte1 = Reg0000x

                ' When BuscaLotac returns True, nothing is saved or counted. The decrement below
                ' gives the sequence number back, so the next record reuses it and no gap appears.
                If .BuscaLotac() = False Then

                    Call .Salva(1)

                    If .Retorno Then
                        Return -1
                    End If


                    TtReg0000 = TtReg0000 + 1

                    TtRegBl0 = TtRegBl0 + 1

                Else
                    vrNrSeq = vrNrSeq - 1
                End If

            End With

        End With


        Exit Function

Erro_fGeraReg0000:
        fGeraReg0000 = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração MANAD Reg. 0000")
        Select Case fGeraReg0000
            Case 4 : Resume
            Case 5 : Resume Next
        End Select

        Return -1

    End Function
    ''' <summary>
    ''' Opens block 0 with IND_MOV always "0". It counts toward TtRegBl0 only after a successful
    ''' save.
    ''' </summary>
    Private Function fGeraReg0001() As Short
        On Error GoTo Erro_fGeraReg0001

        vrNrSeq = vrNrSeq + 1

        With Reg0001
            .REG.Value = "0001"
            .IND_MOV.Value = "0"

        End With

        Reg0001x = Reg0001.REG.Value & "|" & Reg0001.IND_MOV.Value

        With oMan
            .CodEmpresa = ZENTATRA.CodEmpresa
            .ChavePrincipal = "0001"
            .NroSequencia = vrNrSeq

            .ChaveAux1 = "1"
            .ChaveAux2 = "1"
            .ChaveAux3 = "1"
            .ChaveAux4 = "0"

            .RegParte1 = Reg0001x

            Call .Salva(1)

            If .Retorno Then
                Return -1
            End If

        End With

        TtReg0001 = TtReg0001 + 1

        TtRegBl0 = TtRegBl0 + 1

        Exit Function

Erro_fGeraReg0001:
        fGeraReg0001 = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração MANAD Reg. 0001")
        Select Case fGeraReg0001
            Case 4 : Resume
            Case 5 : Resume Next
        End Select

        Return -1

    End Function


End Class
