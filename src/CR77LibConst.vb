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

''' <summary>
''' Message numbers of the message catalogue shown by oErr.CR_Msg.
''' </summary>
Public Enum cr77LibMens As Integer
    CR_ERRO12 = 12
    CR_ERRO13 = 13
    CR_ERRO16 = 16
    CR_ERRO24 = 24
    CR_ERRO30 = 30
    CR_ERRO32 = 32
    CR_ERRO45 = 45
    CR_ERRO47 = 47
    CR_ERRO93 = 93
    CR_ERRO202 = 202
    CR_ERRO275 = 275
    CR_ERRO276 = 276
    CR_ERRO293 = 293
End Enum

''' <summary>
''' Style (arg 3) and kind (arg 5) of oErr.CR_ExibeErros: cr77sys is the critical box the other
''' callers pass as 16.
''' </summary>
Public Enum e_Verbete As Integer
    cr77sys = 16
End Enum

Public Enum e_Severidade As Integer
    cr77SeveridadeAvisoSistema = 0
    cr77SeveridadeErroTratado = 1
    cr77SeveridadeErroFatal = 2
End Enum
