' Builds the declarant part of a pipe-delimited declaration file and supports it with helpers for
' output-file rollover, monthly dependant deductions, a pick list and punctuation stripping.
' fGeraReg1 copies form options and text boxes into the shared RegDirf01 record, then sends the
' header, responsible-person and declarant lines one at a time to fGravaDirf, stopping at the
' first failure. TrocaDisq closes and reopens the shared ArqMagto handle under a numbered name and
' resets the per-disk counter vrRegDisq. fCargaDedDep fills vtDedDep for months 1 to 12 and
' reports -1 if any month is left at zero.
Imports VB = Microsoft.VisualBasic
Imports VBLibrary
Imports VBLibrary.VB6FileMethods
Imports VBLibrary.VB6Methods
Imports CRLib80
Imports CRPLst80
Imports CRErro80
Imports CRLibFAD80
Imports CR77LibLogin.HSIS
Imports System.Management

Partial Class f76Dirf2012ES
	Inherits VB6Form


	''' <summary>
	''' Switches to the next output file. ArqRmgOp is -1 while ArqMagto is open. On Cancel it
	''' returns with prCancel = -1, the file already closed, ArqRmgOp at 0 and nrDisq unchanged, so
	''' the caller must check prCancel before writing again.
	''' </summary>
	Private Sub TrocaDisq(ByRef ArqRmgOp As Short, ByRef X As Short, ByRef prCancel As Short, ByRef nrDisq As Short, ByRef ArqSaida As String)
		
		If ArqRmgOp = -1 Then
            VB6FileMethods.FileClose6(Me.ArqMagto)
		End If
		ArqRmgOp = 0
		
		If Me.opMgDest(2).Value Then
			X = MsgBox6("Coloque outro disquete na unidade!", MsgBoxStyle.OkCancel, "Troca de Disquete")
			If X = MsgBoxResult.Cancel Then
				prCancel = -1
				Exit Sub
			Else
				prCancel = 0
			End If
		Else
			prCancel = 0
		End If
		
		' The counter is raised before the name is built, so the first switch from disk 1 produces
		' suffix 002.
		nrDisq = nrDisq + 1
		
		If Me.opMgDest(1).Value Or Me.opTpProc(1).Value Then
			
			' Replaces the last three characters with the padded counter, for example "SAIDA.001"
			' with nrDisq 2 becomes "SAIDA.002". ArqSaida must have at least three characters for
			' this Mid call.
			ArqSaida = Mid(ArqSaida, 1, Len6(ArqSaida) - 3)
			ArqSaida = ArqSaida & Format6(nrDisq, "000")
		End If
		
		ArqMagto = FreeFile6(0)
        ' Output mode truncates any existing file of that name, and 730 is passed as the record
        ' length.
        VB6FileMethods.FileOpen6(Me.ArqMagto, ArqSaida, OpenMode.Output, , , 730)
		ArqRmgOp = -1
		vrRegDisq = 0
	End Sub


    ''' <summary>
    ''' Sets up the shared pick list PL1 with the login connection. Only index 4 gets its own title,
    ''' fields and SQL, a GRUPO query for the rubric company with apostrophes doubled; any other
    ''' index activates PL1 with whatever settings it already had.
    ''' </summary>
    Private Sub cmdPLst_Click(ByRef Index As Short)
        Me.MousePointer = VBRUN.MousePointerConstants.vbHourglass
        Me.PL1.DBClasse = CR77LibLogin.HSIS.BDClasse
        Me.PL1.DBConexao = CR77LibLogin.HSIS.BDConexao
        Me.PL1.Tipo = crEnumTipoPickList.crPL_SQL
        Me.PL1.Indice = Index

        Select Case Index
            Case 4
                Me.PL1.Tipo = CRPLst80.crEnumTipoPickList.crPL_SQL
                Me.PL1.Titulo = "Grupos de Rubricas"
                Me.PL1.Campo1 = "grpCodGrupo"
                Me.PL1.Campo2 = "grpDenominacao"
                Me.PL1.Sql = "GRUPO WHERE grpCodEmpresa='" & Replace(CR77Lib.P_EmpRubrica, "'", "''") & "'"
                Me.PL1.SqlOrdCod = "ORDER BY grpCodGrupo ASC"

        End Select
        Me.PL1.Ativa()
    End Sub


    ''' <summary>
    ''' Opens the report form modeless with FormChamador = 1 so that form knows which caller opened
    ''' it.
    ''' </summary>
    Private Sub cmdRelEsp_Click() Handles cmdRelEsp.Click
        Me.MousePointer = VBRUN.MousePointerConstants.vbHourglass

        My.Forms.f76DirfEspImp.FormChamador = 1
        My.Forms.f76DirfEspImp.Show(0)

        Me.Refresh()
        Me.MousePointer = VBRUN.MousePointerConstants.vbDefault
    End Sub


	''' <summary>
	''' Loads the monthly deduction per dependant from rubric 051 rows that are enabled and in force
	''' by DtFinal. Returns 0 when all twelve months are filled and -1 otherwise, including on
	''' error.
	''' </summary>
	Private Function fCargaDedDep()
		
		Dim Sql As String = ""
		
		On Error GoTo ErrDed
		
		' The array runs 0 to 12, and only indexes 1 to 12 are used.
		ReDim vtDedDep(12)
		Dim X As Short
		Dim mes As Short
		For mes = 1 To 12
			vtDedDep(mes) = 0
		Next 
		
		
		Sql = "SELECT * FROM RUBRICA_FIXA WHERE rfxCodEmpresa='" & Replace(CR77Lib.P_EmpRubrica, "'", "''") & "'"
		Sql = Sql & " AND rfxCodigoRubrica=051"
		Sql = Sql & " AND rfxDtInicioVigencia<=" & CR77Lib.oLib.CR_FormatData(DtFinal, CR77LibLogin.HSIS.BDClasse)
		Sql = Sql & " AND rfxHabilitado='1'"
		' Rows come newest first, and a month is filled only while it is still zero, so the newest
		' value wins. For example, with rows from 2012-07 (150) and 2011-01 (140) and dtInicio
		' 2012-01-01, months 7 to 12 get 150 and months 1 to 6 get 140.
		Sql = Sql & " ORDER BY rfxDtInicioVigencia DESC"
		
		Dim rsDed As ADODB.Recordset = Nothing
        rsDed = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)

        If Not rsDed.EOF Then
            While Not rsDed.EOF

                Dim mInicial As Short
                ' Both dates are formatted as yyyy/mm/dd so that string order matches date order.
                ' A row starting before dtInicio covers the year from January.
                If Format6(rsDed.Fields("rfxDtInicioVigencia").Value, "yyyy/mm/dd") < Format6(Me.dtInicio, "yyyy/mm/dd") Then
                    mInicial = 1
                Else
                    mInicial = Month(rsDed.Fields("rfxDtInicioVigencia").Value)
                End If

                Dim mS As Short
                For mS = 12 To mInicial Step -1
                    If vtDedDep(mS) = 0 Then
                        vtDedDep(mS) = CR77Lib.oLib.CR_fFormataValor(rsDed.Fields("rfxValor").Value)
                    End If
                Next

                rsDed.MoveNext()
                DoEvents6()
            End While
        End If
		
		fCargaDedDep = 0
		
		' A month is treated as missing if it is still zero, so a zero value stored in the table
		' also triggers message 294.
		For mes = 1 To 12
			If vtDedDep(mes) = 0 Then
				X = CR77Lib.oErr.CR_Msg(294, 64, "Crítica")
				fCargaDedDep = -1
				Exit For
			End If
		Next 
		GoTo SAI_ROTINA
		
' The error handler retries the statement when it gets 4 and skips it when it gets 5. Any other
' result makes the function return -1.
ErrDed: 
		X = CR77Lib.oErr.CR_TrataErros(Err().Number, ErrorToString(), 0, "Carga Dedução por Dependente")
		Select Case X
			Case 4
				Resume 
			Case 5
				Resume Next
		End Select
		fCargaDedDep = -1
		Resume SAI_ROTINA
		
SAI_ROTINA: 
		
		' Runs on both the normal and the error exit so the recordset is always released.
		If Not rsDed Is Nothing Then
			rsDed.Close()
		End If
		rsDed = Nothing
		
	End Function


    ''' <summary>
    ''' Fills RegDirf01 from the form and writes three lines in order: the header, RESPO, then DECPF
    ''' or DECPJ. It returns -1 as soon as any fGravaDirf call fails.
    ''' </summary>
    Private Function fGeraReg1() As Short

        Dim X As Short
        On Error GoTo ErrInsert1
        RegDirf01.Dir01Cgc = Me.filialCGCCompleto
        RegDirf01.Dir01AnoRet = CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)
        ' Option 0 gives N and option 1 gives S. With neither option selected, the flag comes from
        ' vtSitEst for the current branch number in oDrf.
        If opSitEst(0).Value Then
            RegDirf01.Dir01SEI = "N"
        ElseIf opSitEst(1).Value Then
            RegDirf01.Dir01SEI = "S"
        Else
            RegDirf01.Dir01SEI = Me.vtSitEst(Me.oDrf.NroFilial)
        End If

        If opSitDecl(0).Value Then
            RegDirf01.Dir01Decl = "1"
        Else
            RegDirf01.Dir01Decl = "2"
        End If

        ' The company type is used for option 0 and the branch type otherwise. A type of "1" gives
        ' declaration type "2", which later selects the DECPJ line.
        If opTpProc(0).Value Then
            If Trim(sTpEmpresa) = "1" Then
                RegDirf01.Dir01TpDecl = "2"
            Else
                RegDirf01.Dir01TpDecl = "1"
            End If
        Else
            If Trim(Me.tipoFilial) = "1" Then
                RegDirf01.Dir01TpDecl = "2"
            Else
                RegDirf01.Dir01TpDecl = "1"
            End If
        End If

        If opNatDecl(0).Value Then
            RegDirf01.Dir01IdOrgaoFederal = "0"
        ElseIf opNatDecl(1).Value Then
            RegDirf01.Dir01IdOrgaoFederal = "1"
        ElseIf opNatDecl(2).Value Then
            RegDirf01.Dir01IdOrgaoFederal = "2"
        ElseIf opNatDecl(3).Value Then
            RegDirf01.Dir01IdOrgaoFederal = "3"
        ElseIf opNatDecl(4).Value Then
            RegDirf01.Dir01IdOrgaoFederal = "4"
        ElseIf opNatDecl(8).Value Then
            RegDirf01.Dir01IdOrgaoFederal = "8"
        End If

        ' The stored year is the entered year plus one, padded to four digits, so 2011 becomes
        ' "2012".
        RegDirf01.Dir01AnoRef = Format6(CStr(Val(CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)) + 1), "0000")

        If chkIdSocioOstensivo.Value = VBRUN.CheckBoxConstants.vbUnchecked Then
            RegDirf01.Dir01IdSocioOst = "0"
        Else
            RegDirf01.Dir01IdSocioOst = "1"
        End If

        If Me.opTpProc(0).Value Then
            RegDirf01.Dir01NomEmp = VB.Left(CR77LibLogin.HSIS.NomeEmpresa, 60)
        Else
            RegDirf01.Dir01NomEmp = VB.Left(Me.nomeFilial, 60)
        End If

        If Me.opTpProc(0).Value Then
            RegDirf01.Dir01CpfRespEst = CRLib80.CRBiblioteca.GetTextBoxValue(txeCpfRespEst)
        ElseIf tipoFilial = "1" Then
            RegDirf01.Dir01CpfRespEst = Format6(cpfRespCNPJ, "00000000000")
        Else
            RegDirf01.Dir01CpfRespEst = Space(11)
        End If

        If opSitDecl(0).Value Then
            RegDirf01.Dir01DataEvento = Space(8)
            RegDirf01.Dir01TipoEvento = Space(1)
        ElseIf opSitDecl(1).Value Then
            RegDirf01.Dir01DataEvento = CRLib80.CRBiblioteca.GetTextBoxValue(txeDataEvento)
            RegDirf01.Dir01TipoEvento = Space(1)
        ElseIf opSitDecl(2).Value Then
            RegDirf01.Dir01DataEvento = CRLib80.CRBiblioteca.GetTextBoxValue(txeDataEvento)
            RegDirf01.Dir01TipoEvento = "1"
        ElseIf opSitDecl(3).Value Then
            RegDirf01.Dir01DataEvento = CRLib80.CRBiblioteca.GetTextBoxValue(txeDataEvento)
            RegDirf01.Dir01TipoEvento = "2"
        End If


        RegDirf01.Dir01NroRecibo = Me.txNroRecibo.Text
        RegDirf01.Dir01CpfResp = CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF)
        RegDirf01.Dir01NomeResp = VB.Left(txNomeResp.Text, 60)
        RegDirf01.Dir01DDDResp = VB.Left(dddTelefResp, 2)
        RegDirf01.Dir01TelefoneResp = VB.Left(nroTelefResp, 9)
        RegDirf01.Dir01RamalResp = VB.Left(txRamalResp.Text, 6)
        RegDirf01.Dir01FaxResp = VB.Left(nrofaxResp, 9)
        RegDirf01.Dir01E_mailResp = VB.Left(txEmailResp.Text, 50)

        ' Header fields are AnoRef, AnoRet, the SEI flag, the trimmed receipt number and a fixed
        ' literal.
        RegDirf01Tx = "Dirf|" & RegDirf01.Dir01AnoRef & "|" & RegDirf01.Dir01AnoRet & "|" & RegDirf01.Dir01SEI
        RegDirf01Tx &= "|" & Trim(RegDirf01.Dir01NroRecibo) & "|7C2DE7J|"

        If fGravaDirf(RegDirf01Tx) = -1 Then
            Return -1
        End If

        RegDirf01Tx = "RESPO|" & RegDirf01.Dir01CpfResp & "|" & RegDirf01.Dir01NomeResp & "|" & RegDirf01.Dir01DDDResp
        RegDirf01Tx &= "|" & RegDirf01.Dir01TelefoneResp & "|" & Trim(RegDirf01.Dir01RamalResp)
        RegDirf01Tx &= "|" & Trim(RegDirf01.Dir01FaxResp) & "|" & Trim(RegDirf01.Dir01E_mailResp) & "|"
        If fGravaDirf(RegDirf01Tx) = -1 Then
            Return -1
        End If

        If RegDirf01.Dir01TpDecl = "1" Then
            RegDirf01Tx = "DECPF|" & RegDirf01.Dir01Cgc & "|" & RegDirf01.Dir01NomEmp & "|" & "N"
            If Me.chkIdTitServNotasRegistros.Value = VBRUN.CheckBoxConstants.vbChecked Then
                RegDirf01Tx &= "|S"
            Else
                RegDirf01Tx &= "|N"
            End If
            If Me.chkIdPlanoPrivAssistSaude.Value = VBRUN.CheckBoxConstants.vbChecked Then
                RegDirf01Tx &= "|S"
            Else
                RegDirf01Tx &= "|N"
            End If

            If Trim(RegDirf01.Dir01TipoEvento) <> "" Then
                RegDirf01Tx &= "|S"
            Else
                RegDirf01Tx &= "|N"
            End If

            ' Re-reads the event date as yyyymmdd, overwriting the value set earlier, so
            ' 2012-03-05 becomes 20120305. An invalid date leaves the field empty.
            If IsDate6(txeDataEvento.FormattedText) Then
                RegDirf01.Dir01DataEvento = Year(txeDataEvento.FormattedText) & Format6(Month(txeDataEvento.FormattedText), "0#") & Format6(Day(txeDataEvento.FormattedText), "0#")
                RegDirf01Tx &= "|" & RegDirf01.Dir01DataEvento
            Else
                RegDirf01Tx &= "|"
            End If

            If Trim(RegDirf01.Dir01TipoEvento) = "" Then
                RegDirf01Tx &= "|"
            Else
                RegDirf01Tx &= "|" & RegDirf01.Dir01TipoEvento
            End If
        Else
            RegDirf01Tx = "DECPJ|" & RegDirf01.Dir01Cgc & "|" & RegDirf01.Dir01NomEmp
            RegDirf01Tx &= "|" & RegDirf01.Dir01IdOrgaoFederal
            RegDirf01Tx &= "|" & RegDirf01.Dir01CpfRespEst
            If chkIdSocioOstensivo.Value = VBRUN.CheckBoxConstants.vbChecked Then
                RegDirf01Tx &= "|S"
            Else
                RegDirf01Tx &= "|N"
            End If
            ' These three flags are always written as N in this branch.
            RegDirf01Tx &= "|N"
            RegDirf01Tx &= "|N"
            RegDirf01Tx &= "|N"
            If Me.chkIdPlanoPrivAssistSaude.Value = VBRUN.CheckBoxConstants.vbChecked Then
                RegDirf01Tx &= "|S"
            Else
                RegDirf01Tx &= "|N"
            End If
            If Me.chkIdPagtosRefCopa.Value = VBRUN.CheckBoxConstants.vbChecked Then
                RegDirf01Tx &= "|S"
            Else
                RegDirf01Tx &= "|N"
            End If
            If Trim(RegDirf01.Dir01TipoEvento) <> "" Then
                RegDirf01Tx &= "|S"
            Else
                RegDirf01Tx &= "|N"
            End If
            If IsDate6(txeDataEvento.FormattedText) Then
                RegDirf01.Dir01DataEvento = Year(txeDataEvento.FormattedText) & Format6(Month(txeDataEvento.FormattedText), "0#") & Format6(Day(txeDataEvento.FormattedText), "0#")
                RegDirf01Tx &= "|" & RegDirf01.Dir01DataEvento
            Else
                RegDirf01Tx &= "|"
            End If
        End If

        ' The closing pipe ends the last field of either line type.
        RegDirf01Tx &= "|"

        If fGravaDirf(RegDirf01Tx) = -1 Then
            Return -1
        End If

        Return 0

' Same retry and skip handling as fCargaDedDep. Any other result returns -1 without writing
' further lines.
ErrInsert1:
        X = CR77Lib.oErr.CR_TrataErros(Err().Number, ErrorToString(), 0, "Geração DIRF - Reg1 -" & Me.filialCGCCompleto)
        Select Case X
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        Return -1
    End Function

    ''' <summary>
    ''' Trims the text, then replaces each listed punctuation character with a space and keeps every
    ''' other character, so "A-B.C" becomes "A B C" and the length after trimming is kept.
    ''' </summary>
    Public Function fElimEsp(ByRef ptexto) As String
        Dim X As Short
        Dim ctexto, vbuftxt, vcarac As String

        X = 1
        ctexto = Trim(ptexto)
        vbuftxt = ""
        vcarac = ""
        ' The loop ends when Mid returns an empty string past the last character, so empty input
        ' gives an empty result.
        Do While Mid(ctexto, X, 1) <> ""
            vcarac = Mid(ctexto, X, 1)
            Select Case vcarac
                Case ",", ".", ";", ":", "?", "<", ">", "/", "|", "\", "!", "@", "#", "$", "%", "&", "*", "(", ")", "-", "_", "+", "=", "§", "[", "]", "{", "}"
                    vbuftxt &= " "
                    GoTo Proximo
                Case Else
                    vbuftxt &= vcarac
            End Select
Proximo:
            X = X + 1
        Loop

        fElimEsp = vbuftxt

    End Function
End Class
