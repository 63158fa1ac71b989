Option Strict Off
Option Explicit On
Module CR77LibRelats
  Public Sub CR_s77SetRPreviewDim(ByRef pRpt As CRRelMgr80.CRGerenciadorRelatorios, pTitulo As String)
    ' Errors are skipped here, so when pRpt is Nothing every property assignment below fails
    ' silently and the routine still returns normally.
    On Error Resume Next
    If Not IsNothing(pRpt) Then
      pRpt.Reset()
      pRpt.ClearSubRelatorios()
    End If

    pRpt.WindowTitle = "###" & (HSIS.BDClasse) & (HSIS.BDMetodo) & (HSIS.BDConexao.ConnectionString)


    If VBLibrary.VB6Methods.Dir6(HSIS.DiretorioRoot & "BIN\LOADING.GIF", FileAttribute.Normal) <> "" Then
      pRpt.WindowTitle = "@@@" & HSIS.DiretorioRoot & "BIN\LOADING.GIF"
    End If

    ' Whatever the earlier assignments wrote, the title that remains is pTitulo, or the fixed
    ' caption when pTitulo is empty.
    If pTitulo = "" Then
      pRpt.WindowTitle = "Imagem do Relatório"
    Else
      pRpt.WindowTitle = pTitulo
    End If

    pRpt.WindowShowGroupTree = True
    pRpt.WindowShowPrintSetupBtn = True
    pRpt.WindowShowSearchBtn = True
  End Sub


End Module
