' Builds the opening records of a pipe-delimited DIRF export for one declarant, and provides a
' helper that blanks out punctuation in text. fGeraReg1 first fills the RegDirf01 fields from the
' form's option buttons, check boxes and masked boxes, and from values held outside this method
' (filial CNPJ, company and filial type, the responsible person's phone data). It then writes
' three lines through fGravaDirf, in this order: "Dirf", "RESPO", and either "DECPF" or "DECPJ". A
' -1 from any write stops the sequence, so a later line is written only after the earlier ones
' succeed.
Option Strict Off
Option Explicit On

Imports VBLibrary
Imports ADODB
Imports CR77Lib
Imports CR77LibLogin
Imports CR77LibSEmpr
Imports CR77LibPSist

Partial Friend Class f76Dirf2018ES
    Inherits VBLibrary.VB6Form

#Region " Variáveis Form "
    ''' <summary>
    ''' Per-filial fallback for the special-situation flag, indexed by oDrf.NroFilial; it is read
    ''' only when neither opSitEst option is selected.
    ''' </summary>
    Dim vtSitEst As Object()
#End Region

    Public WithEvents txeCPF As VBLibrary.VB6MaskEdBox
    Public WithEvents txEmailResp As VBLibrary.VB6TextBox
    Public WithEvents txRamalResp As VBLibrary.VB6TextBox
    Public WithEvents txNomeResp As VBLibrary.VB6TextBox
    Public WithEvents txeCpfRespEst As VBLibrary.VB6MaskEdBox
    Public WithEvents txeDataEvento As VBLibrary.VB6MaskEdBox

    ''' <summary>
    ''' Returns 0 when all three lines are written, and -1 when a write fails or the error handler
    ''' gives up.
    ''' </summary>
    Private Function fGeraReg1() As Short

        On Error GoTo Erro_Trap

        RegDirf01.Dir01Cgc = filialCGCCompleto
        RegDirf01.Dir01AnoRet = CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)
        If opSitEst(0).Value Then
            RegDirf01.Dir01SEI = "N"
        ElseIf opSitEst(1).Value Then
            RegDirf01.Dir01SEI = "S"
        Else
            RegDirf01.Dir01SEI = vtSitEst(oDrf.NroFilial)
        End If
        If opSitDecl(0).Value Then
            RegDirf01.Dir01Decl = "1"
        Else
            RegDirf01.Dir01Decl = "2"
        End If
        ' Dir01TpDecl decides the last line: type "1" gives "2" (DECPJ), and anything else gives
        ' "1" (DECPF). opTpProc(0) takes the type from sTpEmpresa; otherwise it comes from
        ' tipoFilial. Example: sTpEmpresa " 1 " trims to "1", which gives "2" and a DECPJ line.
        If opTpProc(0).Value = True Then
            If Trim(sTpEmpresa) = "1" Then
                RegDirf01.Dir01TpDecl = "2"
            Else
                RegDirf01.Dir01TpDecl = "1"
            End If
        Else
            If Trim(tipoFilial) = "1" Then
                RegDirf01.Dir01TpDecl = "2"
            Else
                RegDirf01.Dir01TpDecl = "1"
            End If
        End If
        ' If none of these options is selected, Dir01IdOrgaoFederal keeps whatever value it
        ' already held.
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
        ' The reference year is the retention year plus one, padded to four digits. Example:
        ' "2017" gives "2018"; an empty box gives Val 0, so "0001".
        RegDirf01.Dir01AnoRef = VB6Methods.Format6(CStr(Val(CRLib80.CRBiblioteca.GetTextBoxValue(txeAnoRef)) + 1), "0000", 0, 0)
        If chkIdSocioOstensivo.Value = 0 Then
            RegDirf01.Dir01IdSocioOst = "0"
        Else
            RegDirf01.Dir01IdSocioOst = "1"
        End If
        If opTpProc(0).Value = True Then
            RegDirf01.Dir01NomEmp = Strings.Left(HSIS.NomeEmpresa, 60)
        Else
            RegDirf01.Dir01NomEmp = Strings.Left(nomeFilial, 60)
        End If
        ' Company mode takes the CPF typed on the form. A filial of type "1" takes cpfRespCNPJ
        ' padded to 11 digits, and any other filial gets 11 spaces.
        If opTpProc(0).Value = True Then
            RegDirf01.Dir01CpfRespEst = CRLib80.CRBiblioteca.GetTextBoxValue(txeCpfRespEst)
        ElseIf tipoFilial = "1" Then
            RegDirf01.Dir01CpfRespEst = VB6Methods.Format6(cpfRespCNPJ, "00000000000", 0, 0)
        Else
            RegDirf01.Dir01CpfRespEst = Space(11)
        End If
        ' A non-blank TipoEvento later sets the event flag to "S". Option 1 records a date with no
        ' type, and options 2 and 3 record a date with type "1" or "2".
        If opSitDecl(0).Value = True Then
            RegDirf01.Dir01DataEvento = Space(8)
            RegDirf01.Dir01TipoEvento = Space(1)
        ElseIf opSitDecl(1).Value = True Then
            RegDirf01.Dir01DataEvento = CRLib80.CRBiblioteca.GetTextBoxValue(txeDataEvento)
            RegDirf01.Dir01TipoEvento = Space(1)
        ElseIf opSitDecl(2).Value = True Then
            RegDirf01.Dir01DataEvento = CRLib80.CRBiblioteca.GetTextBoxValue(txeDataEvento)
            RegDirf01.Dir01TipoEvento = "1"
        ElseIf opSitDecl(3).Value = True Then
            RegDirf01.Dir01DataEvento = CRLib80.CRBiblioteca.GetTextBoxValue(txeDataEvento)
            RegDirf01.Dir01TipoEvento = "2"
        End If
        RegDirf01.Dir01NroRecibo = txNroRecibo.Text
        RegDirf01.Dir01CpfResp = CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF)
        RegDirf01.Dir01NomeResp = Strings.Left(txNomeResp.Text, 60)
        RegDirf01.Dir01DDDResp = Strings.Left(dddTelefResp, 2)
        RegDirf01.Dir01TelefoneResp = Strings.Left(nroTelefResp, 9)
        RegDirf01.Dir01RamalResp = Strings.Left(txRamalResp.Text, 6)
        RegDirf01.Dir01FaxResp = Strings.Left(nrofaxResp, 9)
        RegDirf01.Dir01E_mailResp = Strings.Left(txEmailResp.Text, 50)
        ' Header line: year of reference, year of retention, special-situation flag, trimmed
        ' receipt number, then a fixed literal written unchanged.
        RegDirf01Tx = "Dirf" & "|" & RegDirf01.Dir01AnoRef & "|" & RegDirf01.Dir01AnoRet & "|" & RegDirf01.Dir01SEI
        RegDirf01Tx = RegDirf01Tx & "|" & Trim(RegDirf01.Dir01NroRecibo) & "|" & "VR4QLM8" & "|"
        ' Each write is checked at once, so a failed header leaves no RESPO or declarant line
        ' behind it.
        Dim iRetGrv As Short = fGravaDirf(RegDirf01Tx)
        If iRetGrv = -1 Then
            fGeraReg1 = -1
            Exit Function
        End If
        ' Responsible-person line. The ramal, fax and e-mail fields are trimmed, but CPF, name,
        ' DDD and telephone are not.
        RegDirf01Tx = "RESPO" & "|" & RegDirf01.Dir01CpfResp & "|" & RegDirf01.Dir01NomeResp & "|" & RegDirf01.Dir01DDDResp
        RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01TelefoneResp & "|" & Trim(RegDirf01.Dir01RamalResp)
        RegDirf01Tx = RegDirf01Tx & "|" & Trim(RegDirf01.Dir01FaxResp) & "|" & Trim(RegDirf01.Dir01E_mailResp) & "|"
        iRetGrv = fGravaDirf(RegDirf01Tx)
        If iRetGrv = -1 Then
            fGeraReg1 = -1
            Exit Function
        End If
        ' Person-declarant field order: CNPJ, name, fixed "N", notary flag, health-plan flag,
        ' ostensive-partner flag, event flag, event date, event type, death flag, death date,
        ' estate flag ("1"/"0"), inventory CPF and inventory name.
        If RegDirf01.Dir01TpDecl = "1" Then
            RegDirf01Tx = "DECPF" & "|" & RegDirf01.Dir01Cgc & "|" & RegDirf01.Dir01NomEmp & "|" & "N"
            If chkIdTitServNotasRegistros.Value = 1 Then
                RegDirf01Tx = RegDirf01Tx & "|" & "S"
            Else
                RegDirf01Tx = RegDirf01Tx & "|" & "N"
            End If
            If chkIdPlanoPrivAssistSaude.Value = 1 Then
                RegDirf01Tx = RegDirf01Tx & "|" & "S"
            Else
                RegDirf01Tx = RegDirf01Tx & "|" & "N"
            End If
            'pergunta
            If chkIdSocioOstensivo.Value = 1 Then
                RegDirf01Tx = RegDirf01Tx & "|" & "S"
            Else
                RegDirf01Tx = RegDirf01Tx & "|" & "N"
            End If
            If Trim(RegDirf01.Dir01TipoEvento) <> "" Then
                RegDirf01Tx = RegDirf01Tx & "|" & "S"
            Else
                RegDirf01Tx = RegDirf01Tx & "|" & "N"
            End If
            ' Converts the event date to YYYYMMDD, overwriting the value set above. Example: 5
            ' March 2018 gives "2018" & "03" & "05" = "20180305". An invalid or empty date leaves
            ' the field empty.
            If VB6Methods.IsDate6(txeDataEvento.FormattedText) Then
                RegDirf01.Dir01DataEvento = Year(CDate(txeDataEvento.FormattedText)) & VB6Methods.Format6(Month(CDate(txeDataEvento.FormattedText)), "0#", 0, 0) & VB6Methods.Format6(Microsoft.VisualBasic.Day(CDate(txeDataEvento.FormattedText)), "0#", 0, 0)
                RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01DataEvento
            Else
                RegDirf01Tx = RegDirf01Tx & "|"
            End If
            If Trim(RegDirf01.Dir01TipoEvento) = "" Then
                RegDirf01Tx = RegDirf01Tx & "|"
            Else
                RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01TipoEvento
            End If
            If chkIndDeclFalec.Value = 1 Then
                RegDirf01Tx = RegDirf01Tx & "|" & "S"
            Else
                RegDirf01Tx = RegDirf01Tx & "|" & "N"
            End If
            ' Death date uses the same YYYYMMDD conversion, and is an empty field when the box
            ' does not hold a valid date.
            If VB6Methods.IsDate6(txeDtObito.FormattedText) Then
                RegDirf01Tx = RegDirf01Tx & "|" & Year(CDate(txeDtObito.FormattedText)) & VB6Methods.Format6(Month(CDate(txeDtObito.FormattedText)), "0#", 0, 0) & VB6Methods.Format6(Microsoft.VisualBasic.Day(CDate(txeDtObito.FormattedText)), "0#", 0, 0)
            Else
                RegDirf01Tx = RegDirf01Tx & "|"
            End If
            If chkIndSitEspolio.Value = 1 Then
                RegDirf01Tx = RegDirf01Tx & "|1"
            Else
                RegDirf01Tx = RegDirf01Tx & "|0"
            End If
            RegDirf01Tx = RegDirf01Tx & "|" & CRLib80.CRBiblioteca.GetTextBoxValue(txeCPfInvent)
            RegDirf01Tx = RegDirf01Tx & "|" & txNomeInvent.Text
        Else
            ' Company-declarant order: CNPJ, name, organ nature code, responsible CPF,
            ' ostensive-partner flag, three fixed "N" flags, health plan, union-controlled entity,
            ' public foundation, event flag, and event date in YYYYMMDD.
            RegDirf01Tx = "DECPJ" & "|" & RegDirf01.Dir01Cgc & "|" & RegDirf01.Dir01NomEmp
            RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01IdOrgaoFederal
            RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01CpfRespEst
            If chkIdSocioOstensivo.Value = 1 Then
                RegDirf01Tx = RegDirf01Tx & "|" & "S"
            Else
                RegDirf01Tx = RegDirf01Tx & "|" & "N"
            End If
            RegDirf01Tx = RegDirf01Tx & "|" & "N"
            RegDirf01Tx = RegDirf01Tx & "|" & "N"
            RegDirf01Tx = RegDirf01Tx & "|" & "N"
            If chkIdPlanoPrivAssistSaude.Value = 1 Then
                RegDirf01Tx = RegDirf01Tx & "|" & "S"
            Else
                RegDirf01Tx = RegDirf01Tx & "|" & "N"
            End If
            If chkEntContrlUniao.Value = 1 Then
                RegDirf01Tx = RegDirf01Tx & "|" & "S"
            Else
                RegDirf01Tx = RegDirf01Tx & "|" & "N"
            End If
            If chkIndFundPubl.Value = 1 Then
                RegDirf01Tx = RegDirf01Tx & "|" & "S"
            Else
                RegDirf01Tx = RegDirf01Tx & "|" & "N"
            End If
            If Trim(RegDirf01.Dir01TipoEvento) <> "" Then
                RegDirf01Tx = RegDirf01Tx & "|" & "S"
            Else
                RegDirf01Tx = RegDirf01Tx & "|" & "N"
            End If
            If VB6Methods.IsDate6(txeDataEvento.FormattedText) Then
                RegDirf01.Dir01DataEvento = Year(CDate(txeDataEvento.FormattedText)) & VB6Methods.Format6(Month(CDate(txeDataEvento.FormattedText)), "0#", 0, 0) & VB6Methods.Format6(Microsoft.VisualBasic.Day(CDate(txeDataEvento.FormattedText)), "0#", 0, 0)
                RegDirf01Tx = RegDirf01Tx & "|" & RegDirf01.Dir01DataEvento
            Else
                RegDirf01Tx = RegDirf01Tx & "|"
            End If
        End If

        ' Both branches leave the line without a closing separator, so the terminating pipe is
        ' added here before the single write.
        RegDirf01Tx = RegDirf01Tx & "|"
        iRetGrv = fGravaDirf(RegDirf01Tx)
        If iRetGrv = -1 Then
            fGeraReg1 = -1
            Exit Function
        End If

        fGeraReg1 = 0

        Exit Function

' CR_TrataErros picks the recovery. 4 retries the failing statement, 5 continues with the next
' one, and anything else returns -1.
Erro_Trap:
        Dim iRetCrt As Short
        iRetCrt = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração DIRF - Reg1 -" & filialCGCCompleto)
        Select Case iRetCrt
            Case 4 'Retrono
                Resume
            Case 5 'Avanco
                Resume Next
            Case Else 'CR_PROGRAMMER ou CR_USR_CANCEL
        End Select
        fGeraReg1 = -1
        Exit Function

    End Function

    ''' <summary>
    ''' Trims the text and replaces each listed punctuation character with one space, so the trimmed
    ''' length is kept. Example: "A-B.C" gives "A B C". Empty input returns "". Letters, digits,
    ''' spaces and accented characters pass through unchanged.
    ''' </summary>
    Function fElimEsp(ByRef ptexto) As String
        'tratamento string inaceitáveis
        Dim psTexto1, psCaracter, psNovoTexto As String
        Dim iCont As Short

        psTexto1 = Trim(ptexto)
        psNovoTexto = ""
        psCaracter = ""

        iCont = 1
        ' Mid returns "" once iCont passes the last character, which ends the scan.
        Do While Mid(psTexto1, iCont, 1) <> ""
            psCaracter = Mid(psTexto1, iCont, 1)
            Select Case psCaracter
                Case ",", ".", ";", ":", "?", "<", ">", "/", "|", "\", "!", "@", "#", "$", "%", "&", "*", "(", ")", "-", "_", "+", "=", "§", "[", "]", "{", "}"
                    psNovoTexto = psNovoTexto & " "
                Case Else
                    psNovoTexto = psNovoTexto & psCaracter
            End Select
            iCont = iCont + 1
        Loop
        fElimEsp = psNovoTexto

    End Function

End Class
