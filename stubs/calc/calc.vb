' Stands in for the Windows calculator (calc.exe), which the main window's CALC button starts with
' Shell("calc.exe") when no window titled Calculadora is open: it opens one empty window with that title.
Module Calc
    Sub Main()
        Application.Run(New Form With {.Text = "Calculadora"})
    End Sub
End Module
