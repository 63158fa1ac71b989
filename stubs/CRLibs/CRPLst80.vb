' Stands in for CRPLst80: the pick-list control (PL) that the forms' "..." buttons open with Ativa.
' It lists Campo1..Campo3 FROM Sql, or, when Sql is a bare table name (the code tables RACACOR,
' ESTADO, CDRETIR), that table's first two columns (code, description). The rows show in a modal
' window; Enter, double-click or OK picks the selected row into Retorno1..3 and raises
' Change(Indice, True); Cancel or Escape raises Change(Indice, False). A click on the first column
' orders by SqlOrdCod, on another by SqlOrdAlfa. Database errors go out through TrapError.
Namespace CRPLst80

    ' The names the forms use for the list kinds; the kind itself is read from Sql.
    Public Enum crEnumTipoPickList
        crPLPadrao
        crPLTabela
        crPLSimples
        crDDRelatorio
        crDisplayEDR
        crpl_Tradicional
        PL_Tradicional
        PL_Evento2
        crPL_SQL
        crPLSql
        crPLstNormal
        crCodigo
        Com_Cod
        Lista
        PickList
        plTabelada
        plSQL1LINHA
        plSQL2COLUNAS
        crpListaTB
        crpLista2Colunas
        crPLLocal
        crPLTCodigo
        crNormal
        crPickList_Nivel1
        crPL_Consulta
        crTpPLSql
        crTpPLTabela
        crDefault
        crEmpMatric
        crLookupPesquisa
        crPLst
        crptlTBELA
        crTPPersonalizado
        plForcaSQL
        ptPickListSimples
        stPickList
        tpPickList
        tpPickView
    End Enum

    Public Class PL
        Inherits UserControl
        Implements System.ComponentModel.ISupportInitialize

        ' The designers wrap the control in BeginInit/EndInit; there is nothing to defer.
        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

        Public Event Change(ByVal Indice As Short, ByVal Status As Boolean)
        Public Event TrapError(ByVal Tipo As Short, ByVal CodErro As Integer, ByVal Descricao As String, ByVal OndeOcorreu As String)

        Public Property Tipo As crEnumTipoPickList
        Public Property DBClasse As Short
        Public Property DBConexao As ADODB.Connection
        Public Property Indice As Short
        Public Property KeyPreview As Boolean
        Public Property Sql As String = ""
        Public Property SqlOrdCod As String = ""
        Public Property SqlOrdAlfa As String = ""
        Public Property Campo1 As String = ""
        Public Property Campo2 As String = ""
        Public Property Campo3 As String = ""
        Public Property Titulo As String = ""
        Public Property TituloCol1 As String = ""
        Public Property TituloCol2 As String = ""
        Public Property TituloCol3 As String = ""

        Public ReadOnly Property Retorno1 As String = ""
        Public ReadOnly Property Retorno2 As String = ""
        Public ReadOnly Property Retorno3 As String = ""

        Private mLista As ListView

        Public Property InvisibleAtRuntime As Boolean
            Get
                Return Not Visible
            End Get
            Set(ByVal Value As Boolean)
                Visible = Not Value
            End Set
        End Property

        ' The column set (Campo3, column titles, orders) holds for one Ativa: forms set it anew
        ' for each list they open.
        Public Sub Ativa()
            Dim oJanela As New Form With {.Text = Titulo, .Size = New Size(520, 400), .KeyPreview = KeyPreview,
                .StartPosition = FormStartPosition.CenterParent, .MinimizeBox = False, .ShowInTaskbar = False}
            Dim oBotoes As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 34, .FlowDirection = FlowDirection.RightToLeft}
            Dim cmdOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
            Dim cmdCancela As New Button With {.Text = "Cancela", .DialogResult = DialogResult.Cancel}
            Dim bEscolheu As Boolean

            _Retorno1 = "" : _Retorno2 = "" : _Retorno3 = ""
            mLista = New ListView With {.View = View.Details, .FullRowSelect = True, .MultiSelect = False, .HideSelection = False, .Dock = DockStyle.Fill}
            Dim aTitulos() As String = {If(TituloCol1 = "", "Código", TituloCol1), If(TituloCol2 = "", "Descrição", TituloCol2), TituloCol3}
            Dim nUltima As Integer = If(Campo3 = "" Or InStr(Trim(Sql), " ") = 0, 1, 2)
            For i = 0 To nUltima
                mLista.Columns.Add(aTitulos(i), If(i = 0, 100, 390 \ nUltima))
            Next
            If Carrega(0) Then
                AddHandler mLista.ItemActivate, Sub() oJanela.DialogResult = DialogResult.OK
                AddHandler mLista.ColumnClick, Sub(o, e) Carrega(e.Column)
                oBotoes.Controls.AddRange({cmdCancela, cmdOK})
                oJanela.Controls.AddRange({mLista, oBotoes})
                oJanela.AcceptButton = cmdOK
                oJanela.CancelButton = cmdCancela
                If oJanela.ShowDialog(FindForm()) = DialogResult.OK And mLista.SelectedItems.Count > 0 Then
                    With mLista.SelectedItems(0).SubItems
                        _Retorno1 = .Item(0).Text : _Retorno2 = .Item(1).Text
                        If .Count > 2 Then _Retorno3 = .Item(2).Text
                    End With
                    bEscolheu = True
                End If
                RaiseEvent Change(Indice, bEscolheu)
            End If
            oJanela.Dispose()
            Campo3 = "" : TituloCol1 = "" : TituloCol2 = "" : TituloCol3 = "" : SqlOrdCod = "" : SqlOrdAlfa = ""
        End Sub

        ' Fills the list ordered for the clicked column; False after a database error.
        Private Function Carrega(ByVal Coluna As Integer) As Boolean
            Dim sOrdem As String = If(Coluna = 0, SqlOrdCod, SqlOrdAlfa)
            Dim rs As ADODB.Recordset

            If sOrdem = "" Then sOrdem = SqlOrdCod & SqlOrdAlfa
            Try
                If InStr(Trim(Sql), " ") = 0 Then
                    rs = DBConexao.Execute("SELECT * FROM " & Sql & " ORDER BY " & (Coluna + 1))
                Else
                    rs = DBConexao.Execute("SELECT " & Campo1 & ", " & Campo2 & If(mLista.Columns.Count = 3, ", " & Campo3, "") & " FROM " & Sql & " " & sOrdem)
                End If
                mLista.Items.Clear()
                Do While Not rs.EOF
                    Dim oItem As New ListViewItem(CStr("" & rs.Fields(0).Value))
                    For i = 1 To mLista.Columns.Count - 1
                        oItem.SubItems.Add("" & rs.Fields(i).Value)
                    Next
                    mLista.Items.Add(oItem)
                    rs.MoveNext()
                Loop
                rs.Close()
                If mLista.Items.Count > 0 Then mLista.Items(0).Selected = True : mLista.Items(0).Focused = True
                Return True
            Catch ex As Exception
                RaiseEvent TrapError(0, Err.Number, ex.Message, "PickList " & Titulo)
                Return False
            End Try
        End Function

    End Class

End Namespace
