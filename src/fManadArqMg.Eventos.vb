Imports VBLibrary

Partial Friend Class fManadArqMg
   Inherits VB6Form

   '____________________________________________________________________________________________
   '| DEFINICOES INCIAIS                                                                       |
   '|__________________________________________________________________________________________|

   'ESTRUTURAS

   'VARIAVEIS
   'Folhas de Pagto.

   'Variaveis de apoio
   Private bProcMarcado As Boolean

   'CONTROLES

   '____________________________________________________________________________________________
   '| EVENTO: Click => PickList                                                                |
   '| OBJETIVO: Rotear a Chamada de Picklist.                                                  |
   '|__________________________________________________________________________________________|
   Private Sub cmdPLst_Click(ByRef Index As Short)
      Dim vSql As String

      vSql = ""                                        'sql principal da pick
      ' The hourglass set here is cleared only in PL1_Change or PL1_TrapError, so every picklist
      ' path must end in one of those events.
      Me.MousePointer = 11

      'Parametros Default para Todo tipo de Picklist
      PL1.DBClasse = HSIS.BDClasse
      PL1.DBConexao = HSIS.BDConexao
      PL1.Tipo = CRPLst80.crEnumTipoPickList.crPLSimples
      ' PL1_Change receives this index back and uses it to decide which field gets the chosen
      ' value, so cases here and there must keep the same numbers.
      PL1.Indice = Index

      Select Case Index
         '==================
         Case 0, 1   'prov e desc
            PL1.Titulo = "Rubricas"
            PL1.Campo1 = "rubCodigoRubrica"
            PL1.Campo2 = "rubDenominacao"
            ' Single quotes in the company code are doubled so the value stays inside the SQL
            ' string literal.
            vSql = "RUBRICA WHERE rubCodEmpresa='" & Replace(P_EmpRubrica, "'", "''") & "'"
            ' A null flag counts the same as zero, so codes whose flag was never set are still
            ' listed.
            vSql = vSql & " AND (rubHabilitada=0 or rubHabilitada is Null)"
            PL1.Sql = vSql
            PL1.SqlOrdCod = "ORDER BY rubCodigoRubrica ASC"
            PL1.SqlOrdAlfa = "ORDER BY rubDenominacao ASC"

            '==================
         Case 2, 3   'Grupo de rubricas e Grupo contabil
            ' Indexes 2 and 3 share one query; only PL1_Change tells the earnings group apart from
            ' the accounting group.
            PL1.Titulo = "Grupos de Rubricas"
            PL1.Campo1 = "grpCodGrupo"
            PL1.Campo2 = "grpDenominacao"
            PL1.Sql = "GRUPO WHERE grpCodEmpresa='" & Replace(P_EmpRubrica, "'", "''") & "'"
            PL1.SqlOrdCod = "ORDER BY grpCodGrupo ASC"

            '==================
         Case 4   'planos de contas tipos
            PL1.Titulo = "Tipos de Plano de Contas"
            PL1.Campo1 = "tplCodPlanoContas"
            PL1.Campo2 = "tplDenominacao"
            ' As with the codes, a null tplHabilitado is treated like zero and the type is
            ' offered.
            PL1.Sql = "TIPO_PLANO WHERE tplCodEmpresa='" & Replace(P_EmpPlnContbl, "'", "''") & "' AND (tplHabilitado Is Null or tplHabilitado = 0)"
            PL1.SqlOrdCod = "ORDER BY tplCodPlanoContas ASC"

      End Select
      PL1.Ativa()
      Exit Sub

   End Sub

   '____________________________________________________________________________________________
   '| EVENTO: CLICK => SELECIONA TODOS                                                         |
   '|__________________________________________________________________________________________|
   Private Sub cmdSelTodos_Click() Handles cmdSelTodos.Click
      Dim i As Short
      For i = 0 To lstTpFol.ListCount - 1
         lstTpFol.Selected(i) = True
      Next i
   End Sub

   '____________________________________________________________________________________________
   '| EVENTO: Clicado (CRTBAR1)                                                                |
   '| OBJETIVO: Rotear o click da Barra de Ferramentas p/ procedimento.                        |
   '| PARAMETROS: Button (Object) => botao presionado pelo usuario na barra de ferramentas.    |
   '|__________________________________________________________________________________________|
   Private Sub CRTBAR1_Clicado(ByVal button As VB6Button) Handles CRTBAR1.Clicado
      On Error GoTo Trata_Erro

      ' Only the "SAI" key does anything; any other button is ignored.
      Select Case button.Key
         Case "SAI"   'Saida
            VB6Methods.Unload6(Me)

      End Select

      Exit Sub

Trata_Erro:

      Call CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Operação", 0)
   End Sub


   '____________________________________________________________________________________________
   '| EVENTO: Load (FORM)                                                                      |
   '| OBJETIVO: Configurar o form p/ inicialização.                                            |
   '|__________________________________________________________________________________________|
   Private Sub Form_Load() Handles MyBase.Load
      Call setaHelpContextID(Me)

      Me.Icon = CR77LibView.FMDI.Icon
      Me.Top = 45
      Me.Left = 45

      CRTBAR1.CR_MostraTitulo(HSIS.MostraTituloTBar)
      CRTBAR1.CR_SetBarra("0000000")

      'Conectando objetos nas estruturas
      With oMan
         .BD = HSIS.BDConexao
         .BDEsquema = ""
         .TipoBanco = HSIS.BDClasse
      End With

      With oEstCUs
         .BD = HSIS.BDConexao
         .TipoBanco = HSIS.BDClasse
      End With

      'Carrega dados iniciais
      Call sCarregaTpFol(lstTpFol)
      Call CR77Lib.oModObj.CR_sCarregaFiliais(cbFilial, 0)

      'pegando mascara de edicao
      If CR77Lib.oModObj.CR_fGetMascEdicao(4, "global", CGCMask, CGCFormat) > 0 Then
         ' A nonzero return means the company ID mask could not be read; the generate button is
         ' disabled and loading stops before the counter below is touched.
         Call CR77Lib.oErr.CR_Msg(30, 64, "Crítica")
         cmdGeraArquivo.Enabled = False
         Exit Sub
      Else
         txeCGC.Mask = CGCMask
      End If

      ' Same check for the taxpayer ID mask; reaching this point means the company mask was
      ' already applied.
      If CR77Lib.oModObj.CR_fGetMascEdicao(6, "global", CPFMask, CPFFormat) > 0 Then
         Call CR77Lib.oErr.CR_Msg(32, 64, "Crítica")
         cmdGeraArquivo.Enabled = False
         Exit Sub
      Else
         txeCPF.Mask = CPFMask
      End If

      'Marca processo em andamento
      CR77Lib.I_ProcGeracaoAtivo = CR77Lib.I_ProcGeracaoAtivo + 1
      bProcMarcado = True

   End Sub

   '__________________________________________________________________________________________
   '| EVENTO: Unload                                                                         |
   '| Objetivo: Desativar programa                                                           |
   '|________________________________________________________________________________________|
   Private Sub Form_Unload(ByRef Cancel As Short) Handles Me.Unload

      Me.MousePointer = 11
      ' Errors are ignored from here on so the counter check at the end always runs, even
      ' though dset is normally already Nothing after sCarregaTpFol.
      On Error Resume Next
      ChDrive(HSIS.Drive)

      dset.Close()
      dset = Nothing
      Sql = ""

      VB6Methods.DoEvents6()

      Me.MousePointer = 0
      'Desmarca processo em andamento
      If bProcMarcado Then
         CR77Lib.I_ProcGeracaoAtivo = CR77Lib.I_ProcGeracaoAtivo - 1
         bProcMarcado = False
      End If

   End Sub

   '____________________________________________________________________________________________
   '| CARREGA PROCEDENCAS DE EVENTOS                                                           |
   '| OBJETIVO: CARREGA O COMBO DE TIPOS DE FOLHA DE PAGAMENTO                                 |
   '|__________________________________________________________________________________________|
   Private Sub sCarregaTpFol(ByRef pLstTpFol As VB6ListBox)
      Dim vSql As String
      Dim i As Short

      'CARREGA COMBO DE TIPOS DE FOLHAS
      vSql = ""
      On Error GoTo Trata_Erro
      ' Quotes in the company code are doubled for the same reason as in the picklist queries.
      vSql = "SELECT * FROM TIPOFOLHA WHERE tflCodEmpresa = '" & Replace(P_EmpTpFolha, "'", "''") & "'"
      dset = HSIS.BDConexao.Execute(vSql, , 0)

      If dset.EOF = False Then
         i = 0
         While dset.EOF = False
            ' The code is shown with four digits and a literal dot, so 101 becomes "01.01" and
            ' 1203 becomes "12.03".
            pLstTpFol.AddItem(VB6Methods.Format6(dset("tflCodFolha").Value, "00\.00", 0, 0) & " - " & dset("tflDenominRotina").Value, -1)
            i = i + 1
            dset.MoveNext()
         End While
         ' The upper bound is i, so with 3 rows the array holds 4 slots (0 to 3); when no rows
         ' come back it is not sized at all.
         ReDim vtTpFol(i)
      End If

Trata_Fim:
      ' dset is Nothing when Execute failed, so Close is called only on a real recordset.
      If dset IsNot Nothing Then
         dset.Close()
      End If
      dset = Nothing
      vSql = ""
      Exit Sub

Trata_Erro:
      ' A return of 4 retries the failing statement, 5 skips it, and anything else falls through
      ' to the cleanup.
      Select Case CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Carga Cód. Folhas")
         Case 4 : Resume
         Case 5 : Resume Next
      End Select
      Resume Trata_Fim

   End Sub

   '_________________________________________________________________________________________
   '|  EVENTO: CLICK (opcao de Identificacao de Funcionarios                                |
   '|  OBJETIVO: OPCOES ENQUADRAMENTO DE FOLHA DE PAGAMENTO ABAIXO DA OPCAO               |
   '|_______________________________________________________________________________________|
   Private Sub opCrIdent_Click(ByRef Index As Short)

      If Index = 0 Then
         frEnqFol.Enabled = True
         opEnqFol(0).Enabled = True
         opEnqFol(1).Enabled = True
         ' Choosing option 0 enables the framing options and selects the first one, so a framing
         ' option is always chosen while they are enabled.
         opEnqFol(0).Value = True
      Else
         ' Both values are cleared before disabling, so no hidden framing choice stays selected.
         opEnqFol(0).Value = False
         opEnqFol(1).Value = False
         opEnqFol(0).Enabled = False
         opEnqFol(1).Enabled = False
         frEnqFol.Enabled = False
      End If

   End Sub

   '____________________________________________________________________________________________
   '| EVENTO: Change (PL1)                                                                     |
   '| OBJETIVO: Retorno de Picklist.                                                           |
   '| PARAMETROS: Indice (Integer) => Indica qual Picklist foi retornada.                      |
   '|             Status (Boolean) => Indica se Picklist será ou não utilizado.                |
   '|__________________________________________________________________________________________|
   Private Sub PL1_Change(ByVal Indice As Short, ByVal Status As Boolean) Handles PL1.Change

      'Verifica existencia de Picklist
      If Status = False Then
         ' A cancelled picklist still passes through Sai_Change so the hourglass is cleared.
         GoTo Sai_Change
      End If

      'De acordo com cada indice, retorna p/ campo
      Select Case Indice
         Case 0   'rubrica prov
            txProv.Text = PL1.Retorno1

         Case 1   'rubrica desc
            txDesc.Text = PL1.Retorno1

         Case 2   'grp de rubricas
            ' Retorno1 is converted to Short; only the group number is kept here, and the name
            ' goes to the text box.
            vrCodGrupo = PL1.Retorno1
            txDenomGrupo.Text = PL1.Retorno2

         Case 3   'grp contabil
            vrCodGrupoCtb = PL1.Retorno1
            txGrpCtb.Text = PL1.Retorno2

         Case 4   'tp plano
            txTpPlano.Text = PL1.Retorno2
            ' The plan type code is kept in vrTpPlano while the text box shows only the
            ' denomination.
            vrTpPlano = PL1.Retorno1

      End Select

Sai_Change:
      Me.MousePointer = 0

   End Sub

   '____________________________________________________________________________________________
   '| EVENTO: TrapError (PL1)                                                                  |
   '| OBJETIVO: Rotear erros de processamento p/ Classe de tratamento.                         |
   '| PARAMETROS: CodErro (Integer) => erro retornado.                                         |
   '|             Tipo (Integer)    => tipo de rotina que originou o erro.                     |
   '|             Descricao (String) => descricao do erro.                                     |
   '|             OndeOcorreu (String) => procedure que gerou o erro.                          |
   '|__________________________________________________________________________________________|
   Private Sub PL1_TrapError(ByVal Tipo As Short, ByVal CodErro As Integer, ByVal Descricao As String, ByVal OndeOcorreu As String) Handles PL1.TrapError
      Call CR77Lib.oErr.CR_TrataErros(CodErro, Descricao, 16, "Picklist")
      Me.MousePointer = 0

   End Sub

   '_________________________________________________________________________________________
   '|  EVENTO: GotFocus (txeDataFinal)                                                      |
   '|_______________________________________________________________________________________|
   Private Sub txeDataFinal_GotFocus() Handles txeDataFinal.GotFocus
      ' The date mask is applied on focus and requires two digits, two digits and four digits
      ' separated by slashes.
      txeDataFinal.Mask = "##/##/####"
   End Sub

   '_________________________________________________________________________________________
   '|  EVENTO: GotFocus (txeDataInicio)                                                     |
   '|_______________________________________________________________________________________|
   Private Sub txeDataInicio_GotFocus() Handles txeDataInicio.GotFocus
      txeDataInicio.Mask = "##/##/####"
   End Sub

   '_________________________________________________________________________________________
   '|  EVENTO: GotFocus (txeDtFimServ)                                                      |
   '|_______________________________________________________________________________________|
   Private Sub txeDtFimServ_GotFocus() Handles txeDtFimServ.GotFocus
      txeDtFimServ.Mask = "##/##/####"
   End Sub

   '_________________________________________________________________________________________
   '|  EVENTO: GotFocus (txeDtIniServ)                                                      |
   '|_______________________________________________________________________________________|
   Private Sub txeDtIniServ_GotFocus() Handles txeDtIniServ.GotFocus
      txeDtIniServ.Mask = "##/##/####"
   End Sub

End Class
