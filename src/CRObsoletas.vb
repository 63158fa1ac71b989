' Shared helpers for legacy forms: they fill list boxes and combo boxes with companies and
' branches read through the shared connection HSIS.BDConexao, select combo entries by code, save
' external registration records through oMatrExterna, read and write per-user registry settings,
' and draw a sunken control border. The module also holds public constants and global state fields
' that other code reads and sets. The query helpers build SQL by concatenation, doubling single
' quotes in text parameters. Most of them release their recordset at a CR_Final label, which both
' the normal path and the error path reach. Errors either go through On Error GoTo to the
' CR77Lib.oErr reporters or are skipped silently under On Error Resume Next.
Option Strict Off
Option Explicit On

Imports VisualBasic6_Support

Module CRObsoletas
  Public Const CT_NORMAL As Short = 0
  Public Const CT_INCLUSAO As Short = 1
  Public Const CT_TAB_VAZIA As Short = 2
  Public Const CT_SALVA As Short = 3
  Public Const CT_CANCELA As Short = 4
  Public Const BT_OK As Short = 0
  Public Const BT_INCLUI As Short = 1
  Public Const BT_EXCLUI As Short = 2
  Public Const BT_CANCELA As Short = 3
  Public Const BT_SALVA As Short = 4
  Public Const BT_IMPRIME As Short = 5
  Public RL_iNroLinPag As Short
  Public RL_iNroColunas As Short
  Public RL_iLinAtual As Short
  Public QL As TD_QdroLotacao
  Public CPes As TD_CadPesStatus
  Public I_iErroRT As Short
  Public I_MaqRTErro As Short
  Public I_fCampoSalario As Boolean
  Public I_fExecMonitor As Boolean
  Public I_sTpBanco As String = ""
  Public I_sDbNmAux As String = ""
  Public I_sUsrSenha As String = ""
  Public I_sEsquema As String = ""
  Public I_sOperExec As String = ""
  Public I_sArqImpSufix As String = ""
  Public P_tbsParGbl4 As Short
  Public I_sErrFile As String = ""
  Public I_sOpenPath As String = ""
  Public I_sOpenNome As String = ""
  Public P_sParEmp500 As String = ""
  Public I_fTpDlg As Short
  Public I_sPtrDlg As String = ""
  Public I_iRITipo As Short
  Public I_HS As TD_RegHistSal

  ''' <summary>
  ''' Returns 0 on success and 1 when Salva leaves a nonzero Retorno or any error is raised. Unlike
  ''' CR_fIncluiMatricExt, it first binds the object to the login connection and database type, and
  ''' it stores the caller's UltSituacao instead of two blanks.
  ''' </summary>
  Function CR_fIncluiMatricExt_UltSit(ByVal MT As TD_MatrExterna) As Short
    On Error GoTo CR_Erro
    Dim Matr As oMatrExterna = New oMatrExterna
    CR_fIncluiMatricExt_UltSit = 0

    ' The connection is attached to Matr.BD before any field is filled, so it is in place when
    ' Salva runs.
    CR77LibLogin.SetaConexao(Matr.BD)
    Matr.TipoBanco = HSIS.BDClasse
    Matr.CodEmpresa = MT.CodEmp
    Matr.NroFilialChave = MT.FilChave
    Matr.NroFilial = MT.Filial
    Matr.CodAgrupMatr = MT.Agrup
    Matr.Candidato = MT.Cand
    Matr.NroMatrExterno = MT.NroMatr
    Matr.CodPessoa = MT.CodPessoa
    Matr.NomeExtenso = Trim(MT.Nome)
    Matr.UltSituacao = MT.UltSituacao

    Matr.Salva()

    If Matr.Retorno <> 0 Then CR_fIncluiMatricExt_UltSit = 1

CR_Final:
    Exit Function
CR_Erro:
    CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Inclusão de Matrícula")
    CR_fIncluiMatricExt_UltSit = 1
    Resume CR_Final

  End Function

  ''' <summary>
  ''' Fills the checked list with one "code - name" entry per company and checks the entry whose
  ''' code equals pCdEmp. A level above zero limits the list to companies linked to any profile of
  ''' the user. Level zero or below lists every company. In both cases, companies whose empReserva
  ''' is '1' are left out.
  ''' </summary>
  Sub CR_sCarregaEmpresasLstBox(ByRef pLstEmp As VBLibrary.VB6CheckedListBox, ByVal pUsrID As String, ByVal pUsrNivel As Short, ByVal pCdEmp As String)
    On Error GoTo CR_Erro

    Dim sSql As String = ""
    Dim rs As ADODB.Recordset
    Dim i As Short

    pLstEmp.Clear()
    i = 0

    sSql = "SELECT DISTINCT E.empCodEmpresa,E.empRazaoSocial "

    If pUsrNivel > 0 Then
      sSql = sSql & " FROM EMPRESA E,SIS_PERFIL_EMPRESA PE"
      sSql = sSql & " WHERE E.empCodEmpresa = PE.CodEmpresa "
      sSql = sSql & " AND PE.CodPerfil IN "
      sSql = sSql & " (SELECT UP.CodPerfil FROM SIS_USUARIO_PERFIL UP"
      ' The user ID is uppercased and its single quotes are doubled so the literal stays well
      ' formed. The clause ends with AND so that the shared reserve filter appended below
      ' completes the WHERE in both branches.
      sSql = sSql & " WHERE UP.CodUsuario='" & Replace(UCase(pUsrID), "'", "''") & "') AND "
    Else
      sSql = sSql & " FROM EMPRESA E WHERE"
    End If

    ' Both branches leave the WHERE open, so this condition must always follow them.
    sSql = sSql & " (E.empReserva Is Null Or E.empReserva <> '1')"
    sSql = sSql & " ORDER BY E.empCodEmpresa ASC"

    rs = HSIS.BDConexao.Execute(sSql, , 0)
    ' On an empty result a message is shown and no entry is checked; CR_Final still closes the
    ' recordset.
    If rs.EOF Then
      CR77Lib.oErr.CR_Msg(519, 16, "Empresas")
      GoTo CR_Final
    End If

    Do While Not rs.EOF
      pLstEmp.AddItem(rs.Fields("EmpCodEmpresa").Value & " - " & rs.Fields("empRazaoSocial").Value)
      ' NewIndex is the position of the item just added. If no code matches, i stays 0 and the
      ' first entry is checked.
      If rs.Fields("EmpCodEmpresa").Value = pCdEmp Then i = pLstEmp.NewIndex
      rs.MoveNext()
    Loop

    pLstEmp.Selected(i) = True

CR_Final:
    If Not rs Is Nothing Then rs.Close()
    rs = Nothing
    Exit Sub

CR_Erro:
    i = (CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Carga das Empresas", 0))
    Resume CR_Final

  End Sub

  ''' <summary>
  ''' Lists the enabled branches of one company, or of several when pCdEmp holds a comma-separated
  ''' list. Profile filtering applies only when the level is above zero and CR_TipoRestricao is
  ''' above 1. Otherwise every enabled branch of those companies is listed.
  ''' </summary>
  Sub CR_sCarregaFiliaisLstBox(ByRef pLstFil As VBLibrary.VB6CheckedListBox, ByVal pUsrID As String, ByVal pUsrNivel As Short, ByVal pCdEmp As String)
    On Error GoTo CR_Erro

    Dim sSql As String = ""
    Dim rs As ADODB.Recordset

    pLstFil.Clear()

    sSql = "SELECT DISTINCT F.filCodEmpresa,F.filNroFilial,F.filNomeFilial, F.filEndCidade, F.filEndEstado "

    If pUsrNivel > 0 And CR77Lib.oModObj.CR_TipoRestricao > 1 Then
      sSql = sSql & " FROM FILIAL F,SIS_PERFIL_FILIAL PF"
      sSql = sSql & " WHERE F.filCodEmpresa = PF.CodEmpresa"
      sSql = sSql & " AND F.filNroFilial = PF.NroFilial"
      If InStr(pCdEmp, ",") > 0 Then
        sSql = sSql & " AND F.filCodEmpresa IN (" & CR_fListaCodEmpresas(pCdEmp) & ")"
      Else
        sSql = sSql & " AND F.filCodEmpresa = " & "'" & Replace(pCdEmp, "'", "''") & "'"
      End If
      ' A null filHabilitado counts as enabled, the same as 0.
      sSql = sSql & " AND (F.filHabilitado = 0 OR F.filHabilitado Is Null) "
      sSql = sSql & " AND PF.CodPerfil IN "
      sSql = sSql & " (SELECT UP.CodPerfil FROM SIS_USUARIO_PERFIL UP"
      sSql = sSql & " WHERE UP.CodUsuario='" & Replace(UCase(pUsrID), "'", "''") & "')"

    Else
      sSql = sSql & " FROM FILIAL F"

      If InStr(pCdEmp, ",") > 0 Then
        sSql = sSql & " WHERE F.filCodEmpresa IN (" & CR_fListaCodEmpresas(pCdEmp) & ")"
      Else
        sSql = sSql & " WHERE F.filCodEmpresa = " & "'" & Replace(pCdEmp, "'", "''") & "'"
      End If

      sSql = sSql & " AND (F.filHabilitado = 0 OR F.filHabilitado Is Null) "

    End If

    sSql = sSql & " ORDER BY F.filCodEmpresa, F.filNroFilial ASC"

    rs = HSIS.BDConexao.Execute(sSql, , 0)
    If rs.EOF Then
      CR77Lib.oErr.CR_Msg(149, 16, "Empresas")
      GoTo CR_Final
    End If

    Do While Not rs.EOF
      ' Right("0000" & n, 4) pads the branch number to four digits: 7 becomes "0007", and 1234
      ' stays "1234".
      pLstFil.AddItem(rs.Fields("FilCodEmpresa").Value & " - " & Right("0000" & rs.Fields("FilNroFilial").Value, 4) & " - " & rs.Fields("filNomeFilial").Value & " - " & rs.Fields("filEndCidade").Value & " - " & rs.Fields("filEndEstado").Value)
      rs.MoveNext()
    Loop

CR_Final:

    If Not rs Is Nothing Then rs.Close()

    rs = Nothing

    Exit Sub

CR_Erro:
    Dim i As Short = (CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Carga das Filiais", 0))
    Resume CR_Final

  End Sub

  ''' <summary>
  ''' Turns a comma-separated code list into a quoted IN list. For example, " 01,'02'" splits into "
  ''' 01" and "'02'". Trimming gives "01", and the outer quotes of the second item are stripped to
  ''' give "02". Each item is then wrapped in quotes with any inner quotes doubled, giving
  ''' "'01','02'".
  ''' </summary>
  Private Function CR_fListaCodEmpresas(ByVal pLista As String) As String
    Dim sRet As String = ""
    Dim sItem As String

    For Each sItem In Split(pLista, ",")
      sItem = Trim(sItem)
      If Len(sItem) >= 2 And Left(sItem, 1) = "'" And Right(sItem, 1) = "'" Then
        sItem = Mid(sItem, 2, Len(sItem) - 2)
      End If
      If sRet <> "" Then sRet = sRet & ","
      sRet = sRet & "'" & Replace(sItem, "'", "''") & "'"
    Next

    CR_fListaCodEmpresas = sRet
  End Function

  ''' <summary>
  ''' Selects the first entry whose first three characters, trimmed, equal pCodEmp. When nothing
  ''' matches, the current selection is left unchanged. An empty combo text shows a message instead
  ''' of searching. Errors are ignored.
  ''' </summary>
  Sub CR_sSetCbEmpresa(ByVal pCodEmp As String, ByRef pCbEmp As VBLibrary.VB6ComboBox)
    On Error Resume Next

    Dim dummy As Short
    Dim i, iFecha, iPtr As Short

    If pCbEmp.ListCount = 0 Then Exit Sub

    If Trim(pCbEmp.Text) = "" Then
      dummy = CR77Lib.oErr.CR_Msg(504, 16, "Assinala Empresa")
    Else
      iFecha = pCbEmp.ListCount - 1
      iPtr = iFecha

      For i = 0 To iPtr
        If Trim(Left(pCbEmp.List(i), 3)) = pCodEmp Then
          pCbEmp.ListIndex = i
          Exit For
        End If

      Next
    End If

  End Sub

  ''' <summary>
  ''' Returns the index of the first entry whose text before its first hyphen equals pTpPess, and 0
  ''' when none does. The scan stops at the first entry that has no hyphen.
  ''' </summary>
  Function CR_fSetTipoPess(ByRef pTpPess As String, ByRef pCtr As VBLibrary.VB6ComboBox) As Short

    Dim i, iTmp, iPtr As Short

    CR_fSetTipoPess = False

    iPtr = pCtr.ListCount - 1
    For i = 0 To iPtr
      iTmp = InStr(pCtr.List(i), "-")
      If iTmp = 0 Then Exit For
      If Left(pCtr.List(i), iTmp - 1) = pTpPess Then
        CR_fSetTipoPess = i
        Exit For
      End If
    Next

  End Function

  ''' <summary>
  ''' Matches on the first two characters of each entry. An empty pTpPess shows a message instead of
  ''' searching.
  ''' </summary>
  Sub CR_sSetCbTpPessoa(ByVal pTpPess As String, ByRef pCbTpPess As VBLibrary.VB6ComboBox)
    On Error Resume Next

    Dim dummy As Short
    Dim i, iFecha, iPtr As Short

    If pCbTpPess.ListCount = 0 Then Exit Sub

    If pTpPess = "" Then
      dummy = CR77Lib.oErr.CR_Msg(135, 16, "Assinala Tipo Pessoa")
    Else
      iFecha = pCbTpPess.ListCount - 1
      iPtr = iFecha

      For i = 0 To iPtr
        If Left(pCbTpPess.List(i), 2) = pTpPess Then
          pCbTpPess.ListIndex = i
          Exit For
        End If
      Next

    End If

  End Sub

  ''' <summary>
  ''' Val reads the leading number of each entry, so "0007 - Centro" gives 7 and matches branch 7.
  ''' Only numbers from 1 to 9999 are searched; anything else shows a message.
  ''' </summary>
  Sub CR_sSetCbFilial(ByVal PNroFilial As Short, ByRef pCbFilial As VBLibrary.VB6ComboBox)
    On Error Resume Next

    Dim dummy As Short
    Dim i, iFecha, iPtr As Short

    If pCbFilial.ListCount = 0 Then Exit Sub

    If PNroFilial < 1 Or PNroFilial > 9999 Then
      dummy = CR77Lib.oErr.CR_Msg(134, 16, "Assinala Filial")
    Else
      iFecha = pCbFilial.ListCount - 1
      iPtr = iFecha

      For i = 0 To iPtr
        If Val(pCbFilial.List(i)) = PNroFilial Then
          pCbFilial.ListIndex = i
          Exit For
        End If
      Next
    End If

  End Sub

  ''' <summary>
  ''' Draws a one-pixel sunken frame around pCtrl on pForm, in twips: dark gray on the top and left
  ''' edges, white on the bottom and right. For example, with Top 300, Height 285 and 15 twips per
  ''' pixel, the top edge falls at 285 and the bottom edge at 585.
  ''' </summary>
  Sub CR_sOutline(ByRef pCtrl As Object, ByRef pForm As VBLibrary.VB6Form)
    Dim dkGray As Integer
    Dim White As Integer
    Dim lTop As Short
    Dim lLeft As Short
    Dim lBottom As Short
    Dim lRight As Short

    lTop = pCtrl.Top - Screen6.TwipsPerPixelY
    lLeft = pCtrl.Left - Screen6.TwipsPerPixelX
    lRight = pCtrl.Left + pCtrl.Width
    lBottom = pCtrl.Top + pCtrl.Height

    dkGray = RGB(128, 128, 128)
    White = RGB(255, 255, 255)

    'Desenha borda de controle:
    pForm.Line(, lLeft, lTop, lRight, lTop, dkGray)
    pForm.Line(, lLeft, lTop, lLeft, lBottom, dkGray)
    pForm.Line(, lLeft, lBottom, lRight, lBottom, White)
    pForm.Line(, lRight, lTop, lRight, lBottom, White)

  End Sub

  ''' <summary>
  ''' Sets pSalDia from the parameter row with sequence 1 for the company, converting its trimmed
  ''' text to a number. If several such rows exist, the last one read wins. If there is none, or an
  ''' error occurs, pSalDia stays 0.
  ''' </summary>
  Sub CR_sCarregaParEmp(ByVal pEmp As String, ByRef pSalDia As Short)
    Dim sSql As String = ""
    Dim rs As ADODB.Recordset

    On Error Resume Next

    pSalDia = 0

    sSql = "SELECT * FROM PARAMETRO_EMPRESA WHERE parEmpCodEmpresa='" & Replace(pEmp, "'", "''") & "'"
    rs = HSIS.BDConexao.Execute(sSql, , 0)
    If rs Is Nothing Then Exit Sub

    Do While Not rs.EOF
      Select Case rs.Fields("parEmpNroSequencial").Value
        Case 1
          pSalDia = Trim(rs.Fields("parEmpConteudoParam").Value)
      End Select

      rs.MoveNext()
    Loop

    If Not rs Is Nothing Then rs.Close()
    rs = Nothing

  End Sub

  ''' <summary>
  ''' Fills the combo with "code-name" entries (no spaces) from direct user-company links, not from
  ''' profiles, and selects the first entry. Errors are shown in a message box.
  ''' </summary>
  Sub CR_sBuscaEmpresas(ByVal pUsrCod As String, ByVal pUsrNivel As Short, ByRef pCmb As VBLibrary.VB6ComboBox)

    Dim sSql As String = ""
    Dim rs As ADODB.Recordset

    On Error GoTo CR_Erro

    pCmb.Clear()

    If pUsrNivel > 0 Then
      sSql = "SELECT EMPRESA.empCodEmpresa, EMPRESA.empRazaoSocial "
      sSql = sSql & " FROM EMPRESA, SIS_USUARIO_EMPRESA "
      sSql = sSql & " WHERE empCodEmpresa = vinCodEmpresa "
      sSql = sSql & " AND vinUsrCodigo = '" & Replace(UCase(pUsrCod), "'", "''") & "' AND "
    Else
      sSql = "SELECT empCodEmpresa,empRazaoSocial "
      ' The table is aliased as EMPRESA so the EMPRESA-prefixed filter appended below works in
      ' both branches.
      sSql = sSql & " FROM EMPRESA EMPRESA WHERE "
    End If
    sSql = sSql & " (EMPRESA.empReserva Is Null Or EMPRESA.empReserva <> '1') "
    sSql = sSql & " ORDER BY EMPRESA.empCodEmpresa ASC"

    rs = HSIS.BDConexao.Execute(sSql, , 0)

    Do While Not rs.EOF
      pCmb.AddItem(rs.Fields("EmpCodEmpresa").Value & "-" & rs.Fields("empRazaoSocial").Value)
      rs.MoveNext()
    Loop

    If pCmb.ListCount > 0 Then
      pCmb.ListIndex = 0
    End If

CR_Final:
    If Not rs Is Nothing Then rs.Close()
    rs = Nothing
    Exit Sub

CR_Erro:
    Call VBLibrary.VB6Methods.MsgBox6("(" & Err.Number & ")-" & ErrorToString(), MsgBoxStyle.Critical, "Busca Empresas")
    Resume CR_Final

  End Sub

  ''' <summary>
  ''' Returns conDenominacao for the given concept code, or "" when no row matches or an error
  ''' occurs. Concatenating with "" turns a null field into an empty string.
  ''' </summary>
  Function CR_TRN_fGetConceito(ByVal pAprov As String, Optional ByVal pCat As Short? = Nothing) As String
    On Error GoTo CR_Erro

    Dim sSql As String = ""
    Dim rs As ADODB.Recordset

    sSql = "SELECT * FROM TRN_CONCEITO"
    sSql = sSql & " WHERE conCodConceito='" & Replace(pAprov, "'", "''") & "'"
    If Not VBLibrary.VB6VariantMethods.IsMissing6(pCat) Then
      ' The category is appended as an unquoted numeric literal.
      sSql = sSql & " AND conCategoria=" & pCat
    End If

    rs = HSIS.BDConexao.Execute(sSql, , 0)
    If rs.EOF Then
      CR_TRN_fGetConceito = ""
    Else
      CR_TRN_fGetConceito = "" & rs.Fields("conDenominacao").Value
    End If

CR_Final:
    If Not rs Is Nothing Then rs.Close()
    rs = Nothing
    Exit Function

CR_Erro:
    Call CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Conceitos")
    CR_TRN_fGetConceito = ""
    Resume CR_Final

  End Function

  ''' <summary>
  ''' Only when pParam is 1 does this set the session date format to DD-MM-YYYY on the given
  ''' connection; other values do nothing.
  ''' </summary>
  Sub CR_sOracleSetDataPre(ByVal Cnx As ADODB.Connection, ByVal pParam As Short)
    Dim sSql As String = ""

    If pParam = 1 Then
      On Error GoTo CR_Erro

      sSql = "ALTER SESSION SET NLS_DATE_FORMAT='DD-MM-YYYY'"
      Cnx.Execute(sSql)
      Exit Sub

CR_Erro:
    Call CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Função: Oracle Set DateFormat(PRE)")

    End If

  End Sub

  ''' <summary>
  ''' Works like the list-box version but fills a combo. The combo is cleared only when rows come
  ''' back, so an empty result leaves its earlier items in place. Selection falls back to index 0
  ''' when no code matches.
  ''' </summary>
  Sub CR_sCarregaEmpresas(ByRef pCbEmp As VBLibrary.VB6ComboBox, ByVal pUsrID As String, ByVal pUsrNivel As Short, ByVal pCdEmp As String)
    On Error GoTo CR_Erro

    Dim sSql As String = ""
    Dim rs As ADODB.Recordset
    Dim i As Short

    i = 0

    sSql = "SELECT DISTINCT E.empCodEmpresa,E.empRazaoSocial "

    If pUsrNivel > 0 Then
      sSql = sSql & " FROM EMPRESA E,SIS_PERFIL_EMPRESA PE"
      sSql = sSql & " WHERE E.empCodEmpresa = PE.CodEmpresa"
      sSql = sSql & " AND PE.CodPerfil IN "
      sSql = sSql & " (SELECT UP.CodPerfil FROM SIS_USUARIO_PERFIL UP"
      sSql = sSql & " WHERE UP.CodUsuario='" & Replace(UCase(pUsrID), "'", "''") & "') AND "
    Else
      sSql = sSql & " FROM EMPRESA E WHERE "
    End If
    sSql = sSql & " (E.empReserva Is Null Or E.empReserva <> '1')"
    sSql = sSql & " ORDER BY E.empCodEmpresa ASC"

    rs = HSIS.BDConexao.Execute(sSql, , 0)
    If rs.EOF Then
      CR77Lib.oErr.CR_Msg(519, 16, "Empresas")
    Else
      pCbEmp.Items.Clear()
      Do While Not rs.EOF
        pCbEmp.AddItem(rs.Fields("EmpCodEmpresa").Value & " - " & rs.Fields("empRazaoSocial").Value)
        If rs.Fields("EmpCodEmpresa").Value = pCdEmp Then i = pCbEmp.NewIndex
        rs.MoveNext()
      Loop
      pCbEmp.ListIndex = i
    End If

CR_Final:
    If Not rs Is Nothing Then rs.Close()
    rs = Nothing
    Exit Sub

CR_Erro:
    i = (CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Carga das Empresas CR_sCarregaEmpresas", 0))
    Resume CR_Final

  End Sub

  ''' <summary>
  ''' When pOper is 0, returns the stored value named pModulo as a Short. Any other pOper writes
  ''' pModo and returns -1. A missing key, or a missing or non-numeric value, leaves the result at 0
  ''' because errors are skipped.
  ''' </summary>
  Function CR_f76SetModoImpressao(ByVal pModulo As String, ByVal pModo As Short, ByVal pOper As Short) As Short
    On Error Resume Next

    Dim ModoImp As String = ""
    ModoImp = VBLibrary.VB6Methods.String6(5, " ")
    ' The key is opened writable so the same handle serves both reading and writing.
    Dim RK As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\\Mitadex\\" & CR77LibLogin.HSIS.VERSAO & "\\ModoImpressao", True)

    If Not IsNothing(RK) Then
      If pOper = 0 Then
        ModoImp = CStr(RK.GetValue(pModulo))
        CR_f76SetModoImpressao = CShort(ModoImp)
      Else
        RK.SetValue(pModulo, CStr(pModo))
        CR_f76SetModoImpressao = -1
      End If
      RK.Close()
    End If
  End Function

  ''' <summary>
  ''' Same as CR_fIncluiMatricExt_UltSit, but it sets no connection or database type, and
  ''' UltSituacao is always two blanks.
  ''' </summary>
  Function CR_fIncluiMatricExt(ByVal MT As TD_MatrExterna) As Short
    On Error GoTo CR_Erro
    Dim Matr As oMatrExterna = New oMatrExterna

    CR_fIncluiMatricExt = 0

    With Matr
      .CodEmpresa = MT.CodEmp
      .NroFilialChave = MT.FilChave
      .NroFilial = MT.Filial
      .CodAgrupMatr = MT.Agrup
      .Candidato = MT.Cand
      .NroMatrExterno = MT.NroMatr
      .CodPessoa = MT.CodPessoa
      .NomeExtenso = Trim(MT.Nome)
      .UltSituacao = "  "
    End With

    Matr.Salva()

    If Matr.Retorno <> 0 Then CR_fIncluiMatricExt = 1

CR_Final:
    Exit Function

CR_Erro:
    CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Inclusão de Matrícula")
    CR_fIncluiMatricExt = 1
    Resume CR_Final

  End Function

  ''' <summary>
  ''' Setting Rows to 1 drops the existing data rows. Rows is then rebuilt from the control height
  ''' divided by 230; for example, a height of 2300 gives 10 rows.
  ''' </summary>
  Sub CR_sLimpaGrid(ByRef pGrid As VBLibrary.VB6MSFlexGrid)
    On Error Resume Next

    With pGrid
      .Rows = 1
      .Rows = CInt(CType(pGrid, VBLibrary.VB6Control).Height / 230)
    End With

  End Sub

  ''' <summary>
  ''' Loads the preview window position and size from the per-user registry into the RP_ globals. A
  ''' blank or absent value gives the default: top 70, left 10, width 650 or height 650. If the key
  ''' does not exist, no global is changed. A value that does not convert leaves its global
  ''' unchanged.
  ''' </summary>
  Sub CR_sGetRPreviewDim()
    On Error Resume Next

    Dim sVal As String = ""
    Dim RK As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\\Mitadex\\" & CR77LibLogin.HSIS.VERSAO & "\\ReportPreview", True)

    If Not IsNothing(RK) Then
      sVal = CStr(RK.GetValue("Topo"))
      If Trim(sVal) = "" Then
        RP_iTop = 70
      Else
        RP_iTop = CShort(sVal)
      End If

      sVal = CStr(RK.GetValue("LadoEsq"))
      If Trim(sVal) = "" Then
        RP_iLeft = 10
      Else
        RP_iLeft = CShort(sVal)
      End If

      sVal = CStr(RK.GetValue("Largura"))
      If Trim(sVal) = "" Then
        RP_iWidth = 650
      Else
        RP_iWidth = CShort(sVal)
      End If

      sVal = CStr(RK.GetValue("Altura"))
      If Trim(sVal) = "" Then
        RP_iHeight = 650
      Else
        RP_iHeight = CShort(sVal)
      End If
      RK.Close()
    End If
  End Sub

End Module
