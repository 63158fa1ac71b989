Friend Module CR77LibConst
Public Const CR_COPYRIGHT As String = "(C) 1995-2016 by Example Software Co."
''' <summary>
''' The version is a Short constant, and the 77 also appears in the module name CR77LibConst.
''' </summary>
Public Const CT_VERSAO As Short = 77
Public Const CT_NROMODULOS As Short = 32
Public Const CT_NROCODEMP As Short = 14
Public Const CT_NROPARGLO As Short = 104
Public Const CT_NROPAREMP As Short = 93
Public Const CT_NROPARFIL As Short = 64
Public Const CT_NROPARGRPS As Short = 68
Public Const CT_NROREGINT As Short = 91
End Module
