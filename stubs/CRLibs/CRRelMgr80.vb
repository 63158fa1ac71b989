' Stands in for CRRelMgr80: the report manager (CRGerenciadorRelatorios). There is no report engine
' here: Action 1 (preview) or 2 (print) writes <report name>.txt in the temp directory, naming the
' report file, the window title, the selection formula, the formulas set and the connection the
' report would log on with.
Namespace CRRelMgr80

    Public Class CRGerenciadorRelatorios

        Public Property ReportFileName As String = ""
        Public Property SelectionFormula As String = ""
        Public Property SubreportToChange As String = ""
        Public Property WindowTitle As String = ""
        Public Property WindowShowGroupTree As Boolean
        Public Property WindowShowPrintSetupBtn As Boolean
        Public Property WindowShowSearchBtn As Boolean

        Private mFormulas As New SortedDictionary(Of Integer, String)
        Private mConexao As String = ""
        Public ReadOnly Property CodErro As Integer
        Public ReadOnly Property MsgErro As String = ""

        Public Sub SetFormula(ByVal Formula As String, ByVal Indice As Integer)
            mFormulas(Indice) = Formula
        End Sub

        Public Sub LogOnServer(ByVal FonteDados As String, ByVal Usuario As String, ByVal Senha As String)
            mConexao = FonteDados & ", usuário " & Usuario
        End Sub

        ' No report file is read, so no sub-report is known.
        Public Function GetNSubreports() As Integer
            Return 0
        End Function

        Public Function GetNthSubreportName(ByVal n As Short) As String
            Return ""
        End Function

        Public Sub Reset()
            ReportFileName = "" : SelectionFormula = "" : WindowTitle = "" : mConexao = ""
            mFormulas.Clear()
            ClearSubRelatorios()
        End Sub

        Public Sub ClearSubRelatorios()
            SubreportToChange = ""
        End Sub

        Public Function Action(ByVal Acao As Integer) As Boolean
            Dim oTexto As New Text.StringBuilder

            oTexto.AppendLine("Relatório: " & ReportFileName)
            oTexto.AppendLine(If(Acao = 2, "Impressão", "Visualização") & ": " & WindowTitle)
            oTexto.AppendLine("Seleção: " & SelectionFormula)
            For Each oFormula In mFormulas
                oTexto.AppendLine("Fórmula " & oFormula.Key & ": " & oFormula.Value)
            Next
            oTexto.AppendLine("Conexão: " & mConexao)
            Try
                IO.File.WriteAllText(IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetFileNameWithoutExtension(Replace(ReportFileName, "\", "/")) & ".txt"), oTexto.ToString())
                Return True
            Catch ex As Exception
                _CodErro = Err.Number
                _MsgErro = ex.Message
                Return False
            End Try
        End Function

    End Class

End Namespace
