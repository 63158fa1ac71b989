' Stands in for CRToolBar80: the toolbar control (CRTBAR) at the top of the job forms.
' Its buttons carry the keys the forms' Clicado handlers read. CR_SetBarra takes one digit per
' button, in the order below (0 hidden, 1 enabled, 2 shown disabled); positions past the mask are
' hidden, and SAI is always there. No form handles ALTERA or CONSULTA.
Namespace CRToolBar80

    Public Enum crEnumTBBotoes
        CR_MODINCLUSAO = 1
        CR_MODEXCLUSAO = 3
        CR_MODGRAVA = 4
        CR_MODCANCELA = 5
        CR_MODIMPRESSAO = 7
        crTBIMPRIME = 7
    End Enum

    Public Enum crEnumTBBotaoStatus
        StatEnabled = 1
        crBtnHabilitado = 1
        StatDisabled = 2
        crBtnDesativado = 2
    End Enum

    Public Class CRTBAR
        Inherits UserControl
        Implements System.ComponentModel.ISupportInitialize

        ' The designers wrap the control in BeginInit/EndInit; there is nothing to defer.
        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

        Public Event Clicado(ByVal Button As VBLibrary.VB6Button)

        Private ReadOnly mBarra As New ToolStrip With {.Dock = DockStyle.Fill, .GripStyle = ToolStripGripStyle.Hidden}

        Public Sub New()
            For Each sKey In Split("INCLUI ALTERA EXCLUI SALVA CANCELA CONSULTA IMPRIME SAI")
                Dim oImg As New Bitmap(16, 16)
                Using g = Graphics.FromImage(oImg)
                    g.DrawString(Mid(sKey, 1, 1), SystemFonts.DefaultFont, Brushes.Navy, 2, 1)
                End Using
                Dim oBotao As New ToolStripButton(StrConv(sKey, VbStrConv.ProperCase), oImg) With {
                    .Name = sKey, .Tag = "Key" & vbCr & sKey & vbLf, .Available = (sKey = "SAI"), .TextImageRelation = TextImageRelation.ImageAboveText}
                AddHandler oBotao.Click, Sub() If oBotao.Enabled And oBotao.Available Then RaiseEvent Clicado(New VBLibrary.VB6Button(oBotao))
                mBarra.Items.Add(oBotao)
            Next
            Controls.Add(mBarra)
        End Sub

        ' VB6 alignment and DockStyle number None, Top, Bottom, Left, Right alike.
        Public Property Align As VBLibrary.VBRUN.AlignConstants
            Get
                Return CType(Dock, VBLibrary.VBRUN.AlignConstants)
            End Get
            Set(ByVal Value As VBLibrary.VBRUN.AlignConstants)
                Dock = CType(Value, DockStyle)
            End Set
        End Property

        Public Sub CR_SetBarra(ByVal Mascara As String)
            For i = 1 To 7
                CR_SetBotao(i, Val(Mid(Mascara, i, 1)))
            Next
        End Sub

        Public Sub CR_SetBotao(ByVal Botao As crEnumTBBotoes, ByVal Status As crEnumTBBotaoStatus)
            mBarra.Items(Botao - 1).Available = (Status <> 0)
            mBarra.Items(Botao - 1).Enabled = (Status = crEnumTBBotaoStatus.StatEnabled)
        End Sub

        Public Sub CR_MostraTitulo(ByVal Mostra As Boolean)
            For Each oBotao As ToolStripItem In mBarra.Items
                oBotao.DisplayStyle = If(Mostra, ToolStripItemDisplayStyle.ImageAndText, ToolStripItemDisplayStyle.Image)
            Next
        End Sub

    End Class

End Namespace
