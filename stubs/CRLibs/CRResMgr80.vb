' Stands in for CRResMgr80: the summary manager (CRGerenciadorResumos). It keeps the lines the code
' writes and, on CR_ExibeResumo, saves them under the title in <CR_DirTemp><CR_NomeArquivo><station>.txt
' and, when asked, shows them in a window.
Namespace CRResMgr80

    ' The file-name formats the callers name; every summary is saved under the same rule.
    Public Enum crEnumRESNomeArquivo
        crRESNomeArquivoPadrao
        crRESNomeArquivoNORMAL
        crRESNomeArquivoProprio
        crrnaUsarTitulo
        reCR_SEM_DATA
        CR1_05CAR
    End Enum

    Public Class CRGerenciadorResumos

        Public Property CR_DirTemp As String = ""
        Public Property CR_NroEstacao As Short
        Public Property CR_NomeArquivo As String = ""
        Public Property CR_Titulo As String = ""
        Public Property CR_Formato As crEnumRESNomeArquivo

        Private ReadOnly mTexto As New Text.StringBuilder

        Public Sub CR_GravaTexto(ByVal Linha As String)
            mTexto.AppendLine(Linha)
        End Sub

        Public Sub CR_ExibeResumo(ByVal Exibe As Boolean)
            Dim sTexto As String = CR_Titulo & vbCrLf & mTexto.ToString()

            IO.File.WriteAllText(IO.Path.Combine(CR_DirTemp, CR_NomeArquivo & CR_NroEstacao & ".txt"), sTexto)
            If Exibe Then
                Dim oJanela As New Form With {.Text = CR_Titulo, .Size = New Size(640, 480), .StartPosition = FormStartPosition.CenterScreen}
                oJanela.Controls.Add(New TextBox With {.Text = sTexto, .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both,
                    .WordWrap = False, .Dock = DockStyle.Fill, .Font = New Font(FontFamily.GenericMonospace, 9)})
                oJanela.Show()
            End If
        End Sub

    End Class

End Namespace
