' Groups helper routines of o77CRLib that read the shared connection HSIS.BDConexao. They fill a
' list box with person types filtered by the user's level, restriction type and profiles, compute
' the next free code of a table, read the pack number from the database version, convert times to
' minutes, and look up person and lotação data. The properties hold the user name, level and
' restriction type that CR_sCarregaTpPessLstBox2 reads, so they must be set before it runs. Two
' checks look for pending salary change requests and for contracts ending soon. They can return 1
' as a flag and, in report mode 2, write a summary through CRGerenciadorResumos and display it.
Partial Friend Class o77CRLib


  ''' <summary>
  ''' Adds "code-denomination" items to the list box on top of whatever it already holds. Under On
  ''' Error Resume Next, a failing step is skipped and the routine carries on.
  ''' </summary>
  Public Sub CR_sCarregaTpPessLstBox2(ByRef pLstTpPess As VBLibrary.VB6ListBox, ByVal pModo As Short)

    '-----------------------------------------------------------------------------------
    'Carga de Tipo de Pessoa no Objeto ListBox de acordo com o modo passado 
    '                   pModo=0 Carrega somente Tipo de Pessoa Física
    '                   pModo=2 Carrega todos os Tipos de Pessoa
    '                   pModo=4 Carrega somente Tipo de Pessoa Física de cadastro
    '-----------------------------------------------------------------------------------
    On Error Resume Next

    Dim mSql As String
    Dim mRs As ADODB.Recordset
    Dim mNomeParam, mValorParam As String
    Dim mIncTpPess As Short

    mSql = ""
    mNomeParam = ""
    mValorParam = ""

    ' Reads general parameter 6 into mNomeParam. The call's return value is always overwritten
    ' before it is used, so only the name matters here.
    mIncTpPess = CR77Lib.oFAD.CR_fGetParamGEF(0, "", 0, 6, mNomeParam)

    ' When the installation parameter is CST0007, parameter 609 for the current company supplies
    ' the text of allowed type codes, which filters the rows below.
    If Trim(mNomeParam) = "CST0007" Then
      mIncTpPess = CR77Lib.oFAD.CR_fGetParamGEF(1, mvarCodEmpresa, 0, 609, mValorParam)
    End If

    ' Level 0, or any level with restriction type below 2, sees all types for the mode. Other
    ' users see only types linked to one of their profiles in SIS_PERFIL_TIPOPESSOA. Only modes 0,
    ' 2 and 4 build a query; any other mode leaves mSql empty.
    If mvarUsrNivel = 0 Or (mvarUsrNivel > 0 And mvarTipoRestricao < 2) Then
      Select Case pModo
        Case 0
          mSql = "SELECT * FROM TIPO_PESSOA WHERE tppTipoFisJur = 1"
        Case 2
          mSql = "SELECT * FROM TIPO_PESSOA"
        Case 4
          mSql = "SELECT * FROM TIPO_PESSOA WHERE tppTipoFisJur = 1 and tppPesFisCadastro = 1"
      End Select
    Else
      Select Case pModo
        Case 0
          mSql = "SELECT DISTINCT tppCodTipoPessoa, tppDenominacao FROM TIPO_PESSOA, SIS_PERFIL_TIPOPESSOA"
          mSql = mSql & " WHERE tppCodTipoPessoa = CodTipoPessoa AND tppTipoFisJur = 1" 'Verificando só Tipo Físico
          mSql = mSql & " AND CodPerfil IN"
          mSql = mSql & " (SELECT CodPerfil FROM SIS_USUARIO_PERFIL"
          ' The user name is uppercased and its single quotes are doubled so it stays inside the
          ' SQL literal.
          mSql = mSql & " WHERE CodUsuario = '" & UCase(Replace(mvarUsrNome, "'", "''")) & "')"
        Case 2
          mSql = "SELECT DISTINCT tppCodTipoPessoa, tppDenominacao FROM TIPO_PESSOA, SIS_PERFIL_TIPOPESSOA"
          mSql = mSql & " WHERE tppCodTipoPessoa = CodTipoPessoa"
          mSql = mSql & " AND CodPerfil IN"
          mSql = mSql & " (SELECT CodPerfil FROM SIS_USUARIO_PERFIL"
          mSql = mSql & " WHERE CodUsuario = '" & UCase(Replace(mvarUsrNome, "'", "''")) & "')"
        Case 4
          mSql = "SELECT DISTINCT tppCodTipoPessoa, tppDenominacao FROM TIPO_PESSOA, SIS_PERFIL_TIPOPESSOA"
          mSql = mSql & " WHERE tppCodTipoPessoa = CodTipoPessoa AND tppTipoFisJur = 1 and tppPesFisCadastro = 1" 'Verificando só Candidatos
          mSql = mSql & " AND CodPerfil IN"
          mSql = mSql & " (SELECT CodPerfil FROM SIS_USUARIO_PERFIL"
          mSql = mSql & " WHERE CodUsuario = '" & UCase(Replace(mvarUsrNome, "'", "''")) & "')"
      End Select
    End If

    mRs = HSIS.BDConexao.Execute(mSql)
    If Not mRs.EOF Then
      Do While Not mRs.EOF
        If Trim(mNomeParam) = "CST0007" Then
          ' Matching uses InStr, so a code counts as allowed when it appears anywhere inside the
          ' parameter text, not only as a whole entry. Unmatched rows jump to PROXTP and skip
          ' AddItem.
          mIncTpPess = InStr(mValorParam, mRs.Fields("tppCodTipoPessoa").Value)
          If mIncTpPess = 0 Then GoTo PROXTP
        End If
        pLstTpPess.AddItem(mRs.Fields("tppCodTipoPessoa").Value & "-" & mRs.Fields("tppDenominacao").Value)
PROXTP:
        mRs.MoveNext()
      Loop
    End If

    ' Closed here whether or not any rows were read.
    If Not mRs Is Nothing Then
      mRs.Close()
    End If
    mRs = Nothing

  End Sub

  ''' <summary>
  ''' Values below 2 let a user with a nonzero level load all person types in
  ''' CR_sCarregaTpPessLstBox2.
  ''' </summary>
  Public Property CR_TipoRestricao() As Short
    Get
      CR_TipoRestricao = mvarTipoRestricao
    End Get
    Set(ByVal Value As Short)
      mvarTipoRestricao = Value
    End Set
  End Property

  Public WriteOnly Property CR_TpBanco() As Short
    Set(ByVal Value As Short)
      mvarTipoBanco = Value
    End Set
  End Property

  ''' <summary>
  ''' Zero means no profile filtering when person types are loaded.
  ''' </summary>
  Public Property CR_UsrNivel() As Short
    Get
      CR_UsrNivel = mvarUsrNivel
    End Get
    Set(ByVal Value As Short)
      mvarUsrNivel = Value
    End Set
  End Property

  ''' <summary>
  ''' Used uppercased as CodUsuario when person types are filtered by profile.
  ''' </summary>
  Public Property CR_UsrNome() As String
    Get
      CR_UsrNome = mvarUsrNome
    End Get
    Set(ByVal Value As String)
      mvarUsrNome = Value
    End Set
  End Property

  Public ReadOnly Property CR_ValorPassagem() As Double
    Get
      CR_ValorPassagem = mvarValorPassagem
    End Get
  End Property

  ''' <summary>
  ''' Returns MAX of pNomeCampo in pNomeTabela plus 1, or 1 when the table is empty and MAX is null;
  ''' for example, a maximum of 41 yields 42. Both names go straight into the SQL text, so they must
  ''' be valid table and column names. The result is set to 0 first, so a failed query shows the
  ''' error and returns 0.
  ''' </summary>
  Public Function f77SequenciaGenerica(ByVal pNomeTabela As String, ByVal pNomeCampo As String) As Integer

    Dim mSql As String
    Dim mRs As ADODB.Recordset
    On Error GoTo LOCAL_ERROR

    f77SequenciaGenerica = 0
    mSql = ""

    mSql = mSql & " SELECT MAX(" & pNomeCampo & ") as MaxCod "
    mSql = mSql & " FROM " & pNomeTabela & " "

    mRs = HSIS.BDConexao.Execute(mSql)

    f77SequenciaGenerica = If(Not IsDBNull(mRs.Fields("MaxCod").Value), mRs.Fields("MaxCod").Value + 1, 1)


FIM_ROUTINE:
    If Not mRs Is Nothing Then
      mRs.Close()
    End If
    mRs = Nothing
    Exit Function

LOCAL_ERROR:
    Dim bRetorno As Short
    bRetorno = CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Carga das Empresas SequenciaGenerica", 0)
    Resume FIM_ROUTINE

  End Function

  ''' <summary>
  ''' Returns the number written between "SP" and the next ")" in the database version string. Val
  ''' stops at the first non-numeric character and yields 0 when the text does not start with
  ''' digits.
  ''' </summary>
  Public Function fGetNroPackAtual() As Integer
    'Função para retornar o número do pack atual
    Dim mPack, mVersao As String
    Dim mPackFim As Short
    '------------------------------------------------------------
    mPack = ""
    '------------------------------------------------------------
    mVersao = CR_f76GetDBVersao()
    '------------------------------------------------------------
    mPack = InStr(mVersao, "SP")
    mPackFim = InStr(mVersao, ")")
    ' The start is the position of "SP" plus 2, and the length runs to just before ")". For
    ' example, with "SP" at 10 and ")" at 14, Mid takes 2 characters from position 12.
    fGetNroPackAtual = CShort(Val(Mid(mVersao, mPack + 2, mPackFim - (mPack + 2))))

  End Function

  ''' <summary>
  ''' Returns the ceiling of the absolute value; positives are negated so that Int, which floors,
  ''' rounds them away from zero. For example, 2.3 becomes -2.3, Int gives -3 and Abs6 gives 3; -2.3
  ''' also gives 3, and 0 gives 0.
  ''' </summary>
  Public Function RoundUp(ByVal value As Double) As Integer
    If value > 0 Then value = -value
    value = Int(value)
    value = VBLibrary.VB6Methods.Abs6(value)
    RoundUp = value
  End Function

  ''' <summary>
  ''' Returns the DePara value of lotação pCod for company HSIS.CodEmpresa, or an empty string when
  ''' no row matches.
  ''' </summary>
  Public Function CR_fBuscaLotPonto(ByVal pCod As String) As String
    Dim mSql As String
    Dim mRs As ADODB.Recordset
    mSql = "select depara from CPA_LOTACAO where codlotacao = '" & Replace(pCod, "'", "''") & "'"
    mSql = mSql & " and codempresa = '" & Replace(HSIS.CodEmpresa, "'", "''") & "'"
    mRs = HSIS.BDConexao.Execute(mSql)
    If Not mRs.EOF Then
      CR_fBuscaLotPonto = mRs.Fields("DePara").Value
    Else
      CR_fBuscaLotPonto = ""
    End If
    mRs.Close()
    mRs = Nothing
  End Function

  ''' <summary>
  ''' Converts a time text to minutes since midnight, first padding short forms to "HH:MM". Returns
  ''' 0 for blank text, unhandled layouts, hours above 24 or minutes above 59, so 0 also stands for
  ''' "00:00".
  ''' </summary>
  Public Function ConvHora2Inteiro(ByVal pHora As String) As Short

    Dim mHorario As String
    Dim mHora, mMinuto As Short

    mHorario = ""
    ConvHora2Inteiro = 0

    If Trim(pHora) = "" Then
      Exit Function
    End If

    ' Length 1 is a bare hour: "7" becomes "07:00" and yields 420.
    If VBLibrary.VB6Methods.Len6(pHora) = 1 Then
      mHorario = "0" & pHora & ":00"
    ElseIf VBLibrary.VB6Methods.Len6(pHora) < 5 Then
      If VBLibrary.VB6Methods.Len6(pHora) = 2 Then
        mHorario = pHora & ":00"
      ElseIf VBLibrary.VB6Methods.Len6(pHora) = 4 And Mid(pHora, 2, 1) = ":" Then
        mHorario = "0" & pHora
      ElseIf Mid(pHora, 3, 1) <> ":" Then
        mHorario = Left(pHora, 2) & ":" & Right(pHora, 2)
      Else
        ' Reached for 3 or 4 characters with a colon in third position, such as "12:3", which
        ' returns 0.
        Exit Function
      End If
    ElseIf VBLibrary.VB6Methods.Len6(pHora) > 5 Then
      ' Longer text keeps only "HH:MM", so "08:15:30" gives 495.
      mHorario = Left(pHora, 5)
    Else
      mHorario = pHora
    End If

    ' Left and Right take the two characters on each side of the colon and are converted to Short
    ' implicitly.
    mHora = Left(mHorario, 2)
    mMinuto = Right(mHorario, 2)

    'Validando o Horário
    If (mHora < 0 Or mHora > 24) Or _
       (mMinuto < 0 Or mMinuto > 59) Then
      Exit Function
    Else
      ' 24 is accepted only as the end of the day: its minutes are dropped, so "24:30" gives 1440.
      If mHora = 24 Then
        mMinuto = 0
      End If
      ConvHora2Inteiro = (mHora * 60) + mMinuto
    End If

  End Function

  ''' <summary>
  ''' Returns 1 when SOLIC_ALTERACAO_SALARIO has rows with sasSituacao 0, else 0. With pTipoPesquisa
  ''' 2 it also lists each requester and scheduled date in the "SolicAltSal" summary.
  ''' </summary>
  Public Function CR_fVerifSolicitacaoAltSalarial(ByVal pTipoPesquisa As Short) As Short

    '-----------------------------------------------------------------------------
    ' Módulo: CRCalUnv
    ' Rotina: CR_fbAcionaFuncao
    '  Disparado por:         CR_sFolhaVerif, CR_sFolhaCalc
    '  Disparos para:         CR_fVerifSolicitacaoAltSalarial
    '
    ' Além de verificar a existência de solicitações aguardando aprovação, usada tb. para
    ' impedir a continuidade de processamento de cálculo de folha quando existem tais solicitações.
    '
    ' Retornos    0 Solicitações não encontradas (ou erro)
    '             1 Solicitações encontradas
    '
    ' 20/09/2005 - Desmembramento das rotinas de verificação de vencimento de contratos
    ' de experiência e solicitações de alteração salarial.
    '-----------------------------------------------------------------------------

    Dim oResMgr As CRResMgr80.CRGerenciadorResumos    'Para criação do resumo

    On Error GoTo LOCAL_ERROR

    Dim mSql As String
    Dim mRs As ADODB.Recordset
    Dim mDtProgrSolic As String

    mDtProgrSolic = ""

    ' The header is written before the query runs, but the summary is shown only when pending rows
    ' are found.
    If pTipoPesquisa = 2 Then 'Vai resumo

      oResMgr = New CRResMgr80.CRGerenciadorResumos

      With oResMgr
        .CR_DirTemp = HSIS.DiretorioTemp
        .CR_Formato = CRResMgr80.crEnumRESNomeArquivo.reCR_SEM_DATA
        .CR_NomeArquivo = "SolicAltSal"
        .CR_NroEstacao = HSIS.NroEstacao
        .CR_Titulo = "Relação das Solicitações de alt. salariais existentes"

        .CR_GravaTexto(HSIS.CodEmpresa & " - " & HSIS.NomeEmpresa)
        .CR_GravaTexto("Existem solicitações pendentes:")
        .CR_GravaTexto("Data da verificação: " & Today)
        .CR_GravaTexto("Arquivo: SolicAltSal")
        .CR_GravaTexto("*---------------------------------")

      End With
    End If

    CR_fVerifSolicitacaoAltSalarial = 0

    'Selecionando as solicitações pendentes ...

    mSql = "SELECT * FROM SOLIC_ALTERACAO_SALARIO"
    mSql = mSql & " WHERE "
    mSql = mSql & " sasSituacao = 0"

    mRs = HSIS.BDConexao.Execute(mSql)

    If mRs.EOF Then
      'nada
    Else

      If mRs.EOF Then
        CR_fVerifSolicitacaoAltSalarial = 0
      Else
        CR_fVerifSolicitacaoAltSalarial = 1
      End If

      If pTipoPesquisa = 2 Then 'Vai resumo

        Do While Not mRs.EOF

          mDtProgrSolic = ""

          ' The scheduled date is printed as dd/mm/yyyy only when it is a valid date; otherwise
          ' that column stays blank.
          If VBLibrary.VB6Methods.IsDate6(mRs.Fields("sasDataProgramada").Value) Then
            mDtProgrSolic = VBLibrary.VB6Methods.Format6(mRs.Fields("sasDataProgramada").Value, "dd/mm/yyyy", 0, 0)
          End If

          ' The requester's name is looked up for each row through CR_fGetNomePessoa.
          oResMgr.CR_GravaTexto(" Requisitante: " & CR77Lib.oModObj.CR_fGetNomePessoa(mRs.Fields("sasCodRequisitante").Value) _
                           & " Data Programada: " & mDtProgrSolic)
          mRs.MoveNext()
        Loop

        oResMgr.CR_ExibeResumo(True)

      End If

    End If

FIM_ETIQ:


    If Not mRs Is Nothing Then
      mRs.Close()
    End If
    mRs = Nothing

    Exit Function


' Any error is reported through CR_TrataErros, forces 0 and resumes at FIM_ETIQ, so the recordset
' is still closed.
LOCAL_ERROR:

    CR_fVerifSolicitacaoAltSalarial = 0

    CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Verifica Solicitações de Alt. Salarial")

    Resume FIM_ETIQ
    Resume


  End Function

  ''' <summary>
  ''' When a row matches person CodPes, fills the ByRef outputs with the external registration,
  ''' name, branch, person type, lotação code and name, and union code, then returns 0. With no
  ''' match it returns -1 and leaves the outputs unchanged. There is no error handler, so database
  ''' errors reach the caller.
  ''' </summary>
  Public Function CR_fGetDadosPessoa(ByVal CodPes As Integer, ByRef Matr As Integer, ByRef Nome As String, _
                                     ByRef Filial As Short, ByRef TpPes As String, ByRef CodLotac As String, _
                                     ByRef NomeLot As String, ByRef CodSind As String) As Short


    '-------------------------------------------------------------------------------
    ' Based on Prototype J:\SiGeRh\CR_Prototypes\Rotinas\RotExt\RotExtAFA.vbp
    '           - Form frmConsultaAfastamento.frm 
    '-------------------------------------------------------------------------------

    Dim mSql As String
    Dim mRs As ADODB.Recordset

    mSql = "Select mteNroMatrExterno, mteNomeExtenso, mteNroFilial, " & _
                  "pesTipoPessoa, pfuCodLotacao, lotDenominacao, pffCodSindicato"

    mSql = mSql & " From matricula_externa, PESSOA_PESS, PESSOA_FUNC, LOTACAO, PESSOA_FIS_FUNC"
    mSql = mSql & " Where mteCodPessoa = pesCodPessoa"
    mSql = mSql & " and  mteCodPessoa=pfuCodPessoa"
    mSql = mSql & " and  mteCodPessoa=pffCodPessoa"
    mSql = mSql & " and pfuCodLotacao=lotCodlotacao"
    ' The lotação must belong to company P_EmpLotac, so a person whose lotação lies in another
    ' company is not found.
    mSql = mSql & " and lotCodEmpresa='" & Replace(P_EmpLotac, "'", "''") & "'"
    mSql = mSql & " and mteCodPessoa=" & CodPes

    mRs = HSIS.BDConexao.Execute(mSql)

    If Not mRs.EOF Then
      Matr = mRs.Fields("mteNroMatrExterno").Value
      Nome = mRs.Fields("mteNomeExtenso").Value
      Filial = mRs.Fields("mteNroFilial").Value
      TpPes = mRs.Fields("pesTipoPessoa").Value
      CodLotac = mRs.Fields("pfuCodLotacao").Value
      NomeLot = mRs.Fields("lotDenominacao").Value
      ' Concatenating with "" turns a null union code into an empty string.
      CodSind = "" & mRs.Fields("pffCodSindicato").Value
      CR_fGetDadosPessoa = 0
    Else
      CR_fGetDadosPessoa = -1
    End If
    mRs.Close()
    mRs = Nothing

  End Function

  Public Function CR_fVerifVctoContrato(ByVal pCodEmpresa As String, _
                                        ByVal pTipoPesquisa As Short, _
                                        ByVal pDiasMens As Short) As Short

    '----------------------------------------------------------------------------------------------
    'Verificação de contratos a vencer nos próximos XX dias
    '
    '   Função de Integridade       :   CR_sFolhaVerif / CR_sFolhaCalcMensal
    '   Nome Módulo                 :   RotAnu (QT50075)
    '
    'Parâmetros :
    '
    '   pCodEmpresa         Empresa para Verificação
    '   pTipoPesquisa       Define se faz somente verificação ou se gera relatório
    '   pDiasMens           Período de dias para verificação de vencimento
    '
    '   O que faz           :   Seleciona as matrículas que tem vencto. de contrato no
    '                           período fornecido; Caso o modo seja relatório, gera resumo
    '                           para as matrículas encontradas.
    '
    '   Mods                :   14/09/2005 - Ajuste para filtrar candidatos (load de admissão)
    ' 
    '   Retornos            :   1 - tem vencimentos - Deve avisar o usuário e solicitar confirmação.
    '                           0 - Não tem
    '-----------------------------------------------------------------------------------

    Dim mCR As CRResMgr80.CRGerenciadorResumos    'Para criação do resumo
    Dim mRs As ADODB.Recordset

    Dim mSql As String
    Dim mDataIni As String            'Data inicial (hoje)
    Dim mDataFim As String            'Data final (hoje +xx dias)
    Dim mVctoCto As String            'Data de Venc. Contrato
    Dim mVctoProrrog As String        'Data de Venc. Contrato Prorrogado

    mSql = ""
    mDataIni = ""
    mDataFim = ""
    mVctoCto = ""
    mVctoProrrog = ""

    On Error GoTo LOCAL_ERROR

    CR_fVerifVctoContrato = 0

    ' Zero days gives no window, so the function returns 0 without running a query.
    If pDiasMens = 0 Then
      '
      'Não estabelece período de verificação
      '
      Exit Function
    End If

    mDataIni = Today
    ' The window includes both ends: with pDiasMens 30 it runs from today to 29 days later,
    ' covering 30 days.
    mDataFim = VBLibrary.VB6VariantMethods.DateAdd6("d", pDiasMens - 1, CDate(mDataIni))

    ' For mode 2 the summary header, with the window dates, is written before any rows are read.
    If pTipoPesquisa = 2 Then 'Vai resumo

      '===========================
      ' Cria gerenciador de resumos
      '===========================

      mCR = New CRResMgr80.CRGerenciadorResumos

      With mCR
        .CR_DirTemp = HSIS.DiretorioTemp
        .CR_Formato = CRResMgr80.crEnumRESNomeArquivo.reCR_SEM_DATA
        .CR_NomeArquivo = "ContrVenc"
        .CR_NroEstacao = HSIS.NroEstacao
        .CR_Titulo = "Relação de Contratos a Vencer nos Próximos " & CStr(pDiasMens) & " Dias"

        .CR_GravaTexto(HSIS.CodEmpresa & " - " & HSIS.NomeEmpresa)
        .CR_GravaTexto("Contratos a Vencer nos Próximos " & CStr(pDiasMens) & " Dias")
        .CR_GravaTexto("Período de Verificação: " & mDataIni & " a " & mDataFim)
        .CR_GravaTexto("Arquivo: ContrVenc")
        .CR_GravaTexto("*---------------------------------------")
      End With

    End If

    ' Mode 1 only tests whether rows exist and returns 1 when at least one does. Every other mode
    ' lists rows into the summary and leaves the result at 0.
    If pTipoPesquisa = 1 Then

      mSql = "SELECT mteCodPessoa"
      mSql = mSql & " FROM MATRICULA_EXTERNA, PESSOA_FUNC"
      mSql = mSql & " WHERE mteCodEmpresa = '" & Replace(pCodEmpresa, "'", "''") & "'"
      mSql = mSql & " AND mteCodPessoa = pfuCodPessoa"
      ' A contract matches when either its end date or its extension end date falls in the window,
      ' with dates formatted according to HSIS.BDClasse. Rows whose last situation is '3' and
      ' candidates are left out.
      mSql = mSql & " AND (pfuDtTerminoContrato BETWEEN " & CR77Lib.oLib.CR_FormatData(mDataIni, HSIS.BDClasse) & " AND " & CR77Lib.oLib.CR_FormatData(mDataFim, HSIS.BDClasse)
      mSql = mSql & " OR   pfuDtTermProrrogContr BETWEEN " & CR77Lib.oLib.CR_FormatData(mDataIni, HSIS.BDClasse) & " AND " & CR77Lib.oLib.CR_FormatData(mDataFim, HSIS.BDClasse) & ")"
      mSql = mSql & " AND mteUltSituacao<>'3'"
      mSql = mSql & " AND mteCandidato = 0"

      mRs = HSIS.BDConexao.Execute(mSql)

      If mRs.EOF = True Then
        'Não tem
        CR_fVerifVctoContrato = 0
      Else
        'Tem vencimento(s)
        CR_fVerifVctoContrato = 1
      End If

    Else
      mSql = "SELECT mteCodEmpresa, mteNroFilial, mteNroMatrExterno, mteNomeExtenso, pfuCodLotacao, pesTipoPessoa, pfuDtTerminoContrato, pfuDtTermProrrogContr"
      mSql = mSql & " FROM MATRICULA_EXTERNA,  PESSOA_FUNC, PESSOA_PESS "
      mSql = mSql & " WHERE mteCodEmpresa = '" & Replace(pCodEmpresa, "'", "''") & "'"
      mSql = mSql & " AND mteCodPessoa = pfuCodPessoa"
      mSql = mSql & " AND mteCodPessoa = pesCodPessoa"

      mSql = mSql & " AND (pfuDtTerminoContrato BETWEEN " & CR77Lib.oLib.CR_FormatData(mDataIni, HSIS.BDClasse) & " AND " & CR77Lib.oLib.CR_FormatData(mDataFim, HSIS.BDClasse)
      mSql = mSql & " OR   pfuDtTermProrrogContr BETWEEN " & CR77Lib.oLib.CR_FormatData(mDataIni, HSIS.BDClasse) & " AND " & CR77Lib.oLib.CR_FormatData(mDataFim, HSIS.BDClasse) & ")"
      mSql = mSql & " AND mteUltSituacao<>'3'"
      mSql = mSql & " AND mteCandidato = 0"
      ' Ordered by branch and then by name, so the summary groups people by branch.
      mSql = mSql & " ORDER BY mteNroFilial, mteNomeExtenso ASC"

      mRs = HSIS.BDConexao.Execute(mSql)

      If mRs.EOF = True Then
        GoTo FIMVER
      End If

      Do While Not mRs.EOF

        ' A null date is replaced by 10 spaces to keep the summary columns aligned.
        If IsDBNull(mRs.Fields("pfuDtTerminoContrato").Value) Then
          mVctoCto = Space(10)
        Else
          mVctoCto = mRs.Fields("pfuDtTerminoContrato").Value
        End If

        If IsDBNull(mRs.Fields("pfuDtTermProrrogContr").Value) Then
          mVctoProrrog = Space(10)
        Else
          mVctoProrrog = mRs.Fields("pfuDtTermProrrogContr").Value
        End If

        ' The branch is zero-padded to four digits (7 becomes "0007"), and the registration is
        ' right-aligned in 10 characters by the "@" format.
        mCR.CR_GravaTexto( _
                          "Fil.: " & VBLibrary.VB6Methods.Format6(mRs.Fields("mteNroFilial").Value, "0000", 0, 0) & _
                          "  Vcto.: " & mVctoCto & Space(1) & _
                          " Prorrog.: " & mVctoProrrog & Space(1) & _
                          VBLibrary.VB6Methods.Format6(mRs.Fields("mteNroMatrExterno").Value, "@@@@@@@@@@", 0, 0) & " " & _
                          mRs.Fields("pesTipoPessoa").Value & "-" & _
                          mRs.Fields("mteNomeExtenso").Value & _
                          " (Lot.: " & mRs.Fields("pfuCodLotacao").Value & ")")

        mRs.MoveNext()

      Loop

      mCR.CR_ExibeResumo(True)

    End If

FIMVER:


    If Not mRs Is Nothing Then
      mRs.Close()
    End If
    mRs = Nothing

    Exit Function

' Errors are reported through CR_TrataErros, return 0 and resume at FIMVER so the recordset is
' closed.
LOCAL_ERROR:


    CR_fVerifVctoContrato = 0

    CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Verifica Contratos a Vencer")

    Resume FIMVER
    Resume


  End Function

End Class
