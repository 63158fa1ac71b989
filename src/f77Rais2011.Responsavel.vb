' Builds the RAIS header record (register 0) from the responsible party's data entered on this
' form, and sets up the shared pick-list control PL1. cmdPLst_Click points PL1 at the login's
' database, chooses a query by button index and opens the list. fGeraReg0 advances the sequence
' counters and fills each Reg0 field from the current dsetrai row and the form controls. It then
' joins the fields in a fixed order into Reg0Tx and writes the text through fGravaRAIS(0). It
' returns 0 on success, or -1 when the write fails or an error is not resumed.
Imports VB = Microsoft.VisualBasic

Partial Class f77Rais2011
    Inherits VBLibrary.VB6Form

  ''' <summary>
  ''' fGeraReg0 reads the masked boxes through GetTextBoxValue and the plain text boxes through
  ''' their Text property.
  ''' </summary>
  Public WithEvents txeDtNascResp As VBLibrary.VB6MaskEdBox
  Public WithEvents txeCpfRespEntrega As VBLibrary.VB6MaskEdBox
  Public WithEvents txeCPF As VBLibrary.VB6MaskEdBox
  Public WithEvents txeCEI As VBLibrary.VB6MaskEdBox
  Public WithEvents txeCGC As VBLibrary.VB6MaskEdBox
  Public WithEvents txeEndCep As VBLibrary.VB6MaskEdBox
  Public WithEvents txeCodMunIBGE As VBLibrary.VB6MaskEdBox
  Public WithEvents txNomeResp As VBLibrary.VB6TextBox
  Public WithEvents txEmailResp As VBLibrary.VB6TextBox
  Public WithEvents txEndRua As VBLibrary.VB6TextBox
  Public WithEvents txEndNumero As VBLibrary.VB6TextBox
  Public WithEvents txEndComplem As VBLibrary.VB6TextBox
  Public WithEvents txEndBairro As VBLibrary.VB6TextBox
  Public WithEvents txEndCidade As VBLibrary.VB6TextBox
  Public WithEvents txEndEstado As VBLibrary.VB6TextBox

  Private Sub cmdPLst_Click(ByRef Index As Short)
    'Trata Botões de PickLists

    With Me
      ' 11 is the VB6 hourglass cursor.
      .MousePointer = 11

      ' The database class and connection are copied from the login session on every click, so the
      ' list always queries the current connection.
      PL1.DBClasse = CR77LibLogin.HSIS.BDClasse
      PL1.DBConexao = CR77LibLogin.HSIS.BDConexao

      ' Two columns is the default type. Indexes 0 and 1 switch it to a one-line list, and indexes
      ' outside the Select set no title or SQL here.
      PL1.Tipo = CRPLst80.crEnumTipoPickList.plSQL2COLUNAS
      PL1.Indice = Index

      Select Case Index

        Case 0 ' Raça
          PL1.Tipo = CRPLst80.crEnumTipoPickList.plSQL1LINHA
          PL1.Titulo = "Raça/Cor"
          PL1.Sql = "RACACOR"

        Case 1 ' Estado
          PL1.Tipo = CRPLst80.crEnumTipoPickList.plSQL1LINHA
          PL1.Titulo = "Estados"
          PL1.Sql = "ESTADO"

        Case 4 ' Grupos de Rubricas
          PL1.Tipo = CRPLst80.crEnumTipoPickList.plSQL2COLUNAS
          PL1.Titulo = "Grupos de Rubricas"
          PL1.Campo1 = "grpCodGrupo"
          PL1.Campo2 = "grpDenominacao"
          ' Single quotes in the company code are doubled so the SQL literal stays closed; a code
          ' A'B becomes A''B.
          PL1.Sql = "GRUPO WHERE " & _
                    "grpCodEmpresa='" & Replace(CR77Lib.P_EmpRubrica, "'", "''") & "'"
          PL1.SqlOrdCod = "ORDER BY grpCodGrupo ASC"

      End Select

      PL1.Ativa()
    End With
  End Sub

  Private Function fGeraReg0() As Short

    On Error GoTo Trata_Erros

    ' Both counters advance before any field is built, so they have already moved if the method
    ' later fails. With vrNrSeq at 0, the record number becomes "000001".
    vrRegDisq = vrRegDisq + 1
    vrNrSeq = vrNrSeq + 1
    Reg0.Rais00NumSeq.Value = VBLibrary.VB6Methods.Format6(vrNrSeq, "000000", 0, 0)

    ' With the first processing option selected, empTipoEmpresa "1" takes the full CGC and any
    ' other value takes the CEI. Otherwise the CGC is used when it is not null or blank, falling
    ' back to the CEI. Both are formatted to 14 digits.
    If opTpProc(0).Value Then
      If dsetrai.Fields("empTipoEmpresa").Value = "1" Then
        Reg0.Rais00Cgc.Value = VBLibrary.VB6Methods.Format6(dsetrai.Fields("filCGCCompleto").Value, "00000000000000", 0, 0)
      Else
        Reg0.Rais00Cgc.Value = VBLibrary.VB6Methods.Format6(dsetrai.Fields("filCEINumero").Value, "00000000000000", 0, 0)
      End If
    Else

      If Not IsDBNull(dsetrai.Fields("filCGCCompleto").Value) AndAlso Trim(dsetrai.Fields("filCGCCompleto").Value) <> "" Then
        Reg0.Rais00Cgc.Value = VBLibrary.VB6Methods.Format6(dsetrai.Fields("filCGCCompleto").Value, "00000000000000", 0, 0)
      Else
        Reg0.Rais00Cgc.Value = VBLibrary.VB6Methods.Format6(dsetrai.Fields("filCEINumero").Value, "00000000000000", 0, 0)
      End If

    End If

    Reg0.Rais00Prefixo.Value = "00"
    Reg0.Rais00Tipo.Value = "0"
    Reg0.Rais00IndResp.Value = "1"

    ' The inscription type is 1, 3 or 4 according to the chosen person type. The number is
    ' zero-filled by prefixing zeros and keeping the rightmost 14 characters, so a 12-digit CEI
    ' gains two leading zeros and longer input loses its leftmost characters.
    If opTpPess(0).Value = True Then
      Reg0.Rais00TpInscrResp.Value = "1"
      Reg0.Rais00InscrResp.Value = VB.Right("00000000000000" & CRLib80.CRBiblioteca.GetTextBoxValue(txeCGC), 14)
    ElseIf opTpPess(1).Value = True Then
      Reg0.Rais00TpInscrResp.Value = "3"
      Reg0.Rais00InscrResp.Value = VB.Right("00000000000000" & CRLib80.CRBiblioteca.GetTextBoxValue(txeCEI), 14)
    Else
      Reg0.Rais00TpInscrResp.Value = "4"
      Reg0.Rais00InscrResp.Value = VB.Right("00000000000000" & CRLib80.CRBiblioteca.GetTextBoxValue(txeCPF), 14)
    End If

    Reg0.Rais00NomeResp.Value = CR77Lib.oLib.CR_fEliminaAcentos(txNomeResp.Text, True)
    Reg0.Rais00EndResp.Value = CR77Lib.oLib.CR_fEliminaAcentos(txEndRua.Text, True)
    ' The house number keeps its last six characters after zero-filling, so "45" becomes "000045".
    Reg0.Rais00EndNroResp.Value = VB.Right("000000" & txEndNumero.Text, 6)
    Reg0.Rais00EndComplResp.Value = CR77Lib.oLib.CR_fEliminaAcentos(txEndComplem.Text, True)
    Reg0.Rais00BaiResp.Value = CR77Lib.oLib.CR_fEliminaAcentos(txEndBairro.Text, True)
    Reg0.Rais00CepResp.Value = VB.Right("00000000" & CRLib80.CRBiblioteca.GetTextBoxValue(txeEndCep), 8)
    Reg0.Rais00CdMunResp.Value = VB.Right("0000000" & CRLib80.CRBiblioteca.GetTextBoxValue(txeCodMunIBGE), 7)
    Reg0.Rais00NmMun.Value = CR77Lib.oLib.CR_fEliminaAcentos(txEndCidade.Text, True)
    Reg0.Rais00UFResp.Value = txEndEstado.Text
    ' DDDTelefone and NroTelefone are set outside this method. Only the last two characters of the
    ' area code are kept, so "011" becomes "11".
    If VBLibrary.VB6Methods.Len6(DDDTelefone) > 2 Then
      Reg0.Rais00DDDTelFax.Value = VB.Right(DDDTelefone, 2)
    Else
      Reg0.Rais00DDDTelFax.Value = DDDTelefone
    End If
    Reg0.Rais00NroTelFax.Value = NroTelefone

    ' The first retification option writes "2" with a zeroed date and CREA. Otherwise the code
    ' writes "1", the retification date as DDMMYYYY (5 March 2011 gives "05032011") and a 12-digit
    ' CREA. Date text that CDate cannot parse raises an error that jumps to Trata_Erros.
    If Me.opRaisRetif(0).Value = True Then
      Reg0.Rais00Retifica.Value = "2"
      Reg0.Rais00DtRetif.Value = VBLibrary.VB6Methods.String6(8, "0")
      Reg0.Rais00CreaRetif.Value = VBLibrary.VB6Methods.String6(12, "0")
    Else
      Reg0.Rais00Retifica.Value = "1"
      Reg0.Rais00DtRetif.Value = VBLibrary.VB6Methods.Format6(VB.Day(CDate(Me.txeDtRetif.Text)), "00", 0, 0) & _
                                 VBLibrary.VB6Methods.Format6(VB.Month(CDate(Me.txeDtRetif.Text)), "00", 0, 0) & _
                                 VBLibrary.VB6Methods.Format6(VB.Year(CDate(Me.txeDtRetif.Text)), "0000", 0, 0)
      Reg0.Rais00CreaRetif.Value = VB.Right("000000000000" & txCreaRetif.Text, 12)
    End If

    ' The generation date is always required and uses the same DDMMYYYY layout.
    Reg0.Rais00DtGeracao.Value = VBLibrary.VB6Methods.Format6(VB.Day(CDate(Me.txeDtGeracao.Text)), "00", 0, 0) & _
                                 VBLibrary.VB6Methods.Format6(VB.Month(CDate(Me.txeDtGeracao.Text)), "00", 0, 0) & _
                                 VBLibrary.VB6Methods.Format6(VB.Year(CDate(Me.txeDtGeracao.Text)), "0000", 0, 0)
    Reg0.Rais00EmailResp.Value = Me.txEmailResp.Text
    Reg0.Rais00Responsavel.Value = CR77Lib.oLib.CR_fEliminaAcentos(txNomeResp.Text, True)
    Reg0.Rais00Fill01.Value = Space(20)
    Reg0.Rais00TamReg.Value = "0551"
    Reg0.Rais00CpfRespEntrega.Value = VB.Right("00000000000" & CRLib80.CRBiblioteca.GetTextBoxValue(txeCpfRespEntrega), 11)
    ' The birth date is copied as the masked box returns it, with no padding.
    Reg0.Rais00DtNascResp.Value = CRLib80.CRBiblioteca.GetTextBoxValue(txeDtNascResp)
    Reg0.Rais00Fill02.Value = Space(159)
    Reg0.Rais00UltPos.Value = "1"

    ' The record layout is fixed by this concatenation order, not by the assignment order above.
    ' For example, InscrResp comes before TpInscrResp, and CreaRetif follows CpfRespEntrega.
    ' Moving a field shifts every later position.
    Reg0Tx = Reg0.Rais00NumSeq.Value & _
             Reg0.Rais00Cgc.Value & _
             Reg0.Rais00Prefixo.Value
    Reg0Tx &= Reg0.Rais00Tipo.Value & _
              Reg0.Rais00IndResp.Value & _
              Reg0.Rais00InscrResp.Value
    Reg0Tx &= Reg0.Rais00TpInscrResp.Value & _
              Reg0.Rais00NomeResp.Value
    Reg0Tx &= Reg0.Rais00EndResp.Value & _
              Reg0.Rais00EndNroResp.Value
    Reg0Tx &= Reg0.Rais00EndComplResp.Value & _
              Reg0.Rais00BaiResp.Value
    Reg0Tx &= Reg0.Rais00CepResp.Value
    Reg0Tx &= Reg0.Rais00CdMunResp.Value & _
              Reg0.Rais00NmMun.Value
    Reg0Tx &= Reg0.Rais00UFResp.Value & _
              Reg0.Rais00DDDTelFax.Value & _
              Reg0.Rais00NroTelFax.Value
    Reg0Tx &= Reg0.Rais00Retifica.Value
    Reg0Tx &= Reg0.Rais00DtRetif.Value & _
              Reg0.Rais00DtGeracao.Value & _
              Reg0.Rais00EmailResp.Value
    Reg0Tx &= Reg0.Rais00Responsavel.Value & _
              Reg0.Rais00Fill01.Value
    Reg0Tx &= Reg0.Rais00TamReg.Value & _
              Reg0.Rais00CpfRespEntrega.Value & _
              Reg0.Rais00CreaRetif.Value
    Reg0Tx &= Reg0.Rais00DtNascResp.Value
    Reg0Tx &= Reg0.Rais00Fill02.Value & _
              Reg0.Rais00UltPos.Value

    ' A -1 from the write is passed straight back to the caller.
    RsFun = fGravaRAIS(0)
    If RsFun = -1 Then
      Return -1
    End If

    ' UltTipo is set only after a successful write.
    UltTipo = 0

    Return 0

Trata_Erros:
    ' CR_TrataErros chooses the recovery. Code 4 retries the failing statement, code 5 continues
    ' after it, and any other code returns -1.
    Dim TrataErr As Short = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Geração RAIS: Reg-0")

    Select Case TrataErr
      Case 4 : Resume
      Case 5 : Resume Next
      Case Else
        'retornar algum erro para a função chamadora
    End Select

    Return -1
End Function
End Class
