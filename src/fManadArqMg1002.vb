' Holds the per-instance state of a form built on VBLibrary.VB6Form: a common dialog, an oManad
' object and an oEstrCmpUsr object, two ADODB recordsets, SQL text buffers and several lookup
' arrays. Sixteen record codes, from 0000 through 9999, each get three fields that share a name
' stem: a TD_2Manad object created with a True argument, a String that starts empty, and an
' Integer counter that starts at zero. TtRegBl0, TtRegBlK and TtRegBl9 add three more counters.
' All of these are private class-level fields, so their values carry over from one method call to
' the next on the same form instance. Field initializers run before InitializeComponents, so every
' As New object already exists when component setup starts.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class fManadArqMg1002
    Inherits VBLibrary.VB6Form

#Region "Código gerado pelo Windows Form Designer"

#End Region

    ''' <summary>
    ''' Created once per form instance by its field initializer, so every use during the form's
    ''' lifetime goes through this same dialog object.
    ''' </summary>
    Dim oCmDialog As New VBLibrary.VB6CommonDialog

    ''' <summary>
    ''' Both objects are built when the form is constructed and live as long as the form does, so
    ''' state set on them in one operation is still present in the next unless it is reassigned.
    ''' </summary>
    Dim oMan As New oManad
    Dim oEstCUs As New oEstrCmpUsr

    ''' <summary>
    ''' Declared without bounds, so it is Nothing until a ReDim sizes it, and indexing it before
    ''' that throws. Its elements are Object, so anything stored in it is late-bound.
    ''' </summary>
    Dim vtTpFol()                                                                       As Object

    ''' <summary>
    ''' Short elements limit each stored value to the range -32768 through 32767.
    ''' </summary>
    Dim vtTpFolManad()                                                                  As Short

    ''' <summary>
    ''' Starts as an empty string rather than Nothing, so concatenation and Length checks work
    ''' before any query text is assigned.
    ''' </summary>
    Dim Sql                                                                             As String = ""

    Dim Sqln                                                                            As String = ""

    ''' <summary>
    ''' Nothing until a recordset is assigned, because the declaration opens no connection and
    ''' creates no object.
    ''' </summary>
    Dim dset                                                                            As ADODB.Recordset

    Dim dsethd                                                                          As ADODB.Recordset

    ''' <summary>
    ''' Starts at 0 for each new form instance. As an Integer it holds values up to 2,147,483,647,
    ''' unlike the Short fields in this class.
    ''' </summary>
    Dim vrNrSeq                                                                         As Integer

    Dim ArqMagto                                                                        As Short

    ''' <summary>
    ''' Each record object is created with the argument True when the form is constructed and is
    ''' then shared by every method of the instance, so values written into a record stay there
    ''' until they are overwritten.
    ''' </summary>
    Dim Reg0000                                                                         As New TD_2ManadReg0000(True)

    Dim Reg0001                                                                         As New TD_2ManadReg0001(True)

    Dim Reg0100                                                                         As New TD_2ManadReg0100(True)

    Dim Reg0990                                                                         As New TD_2ManadReg0990(True)

    Dim RegK001                                                                         As New TD_2ManadRegK001(True)

    Dim RegK050                                                                         As New TD_2ManadRegK050(True)

    Dim RegK100                                                                         As New TD_2ManadRegK100(True)

    Dim RegK150                                                                         As New TD_2ManadRegK150(True)

    Dim RegK200                                                                         As New TD_2ManadRegK200(True)

    Dim RegK250                                                                         As New TD_2ManadRegK250(True)

    Dim RegK300                                                                         As New TD_2ManadRegK300(True)

    Dim RegK990                                                                         As New TD_2ManadRegK990(True)

    Dim Reg9001                                                                         As New TD_2ManadReg9001(True)

    Dim Reg9900                                                                         As New TD_2ManadReg9900(True)

    Dim Reg9990                                                                         As New TD_2ManadReg9990(True)

    Dim Reg9999                                                                         As New TD_2ManadReg9999(True)

    ''' <summary>
    ''' Each text field shares its name stem with a record object above and starts empty rather than
    ''' Nothing, so it can be appended to at once.
    ''' </summary>
    Dim Reg0000x                                                                        As String = ""

    Dim Reg0001x                                                                        As String = ""

    Dim Reg0100x                                                                        As String = ""

    Dim Reg0990x                                                                        As String = ""

    Dim RegK001x                                                                        As String = ""

    Dim RegK050x                                                                        As String = ""

    Dim RegK100x                                                                        As String = ""

    Dim RegK150x                                                                        As String = ""

    Dim RegK200x                                                                        As String = ""

    Dim RegK250x                                                                        As String = ""

    Dim RegK300x                                                                        As String = ""

    Dim RegK990x                                                                        As String = ""

    Dim Reg9001x                                                                        As String = ""

    Dim Reg9900x                                                                        As String = ""

    Dim Reg9990x                                                                        As String = ""

    Dim Reg9999x                                                                        As String = ""

    ''' <summary>
    ''' These counters start at 0 when the form is created. A second run on the same instance begins
    ''' from the earlier totals unless they are set back to zero.
    ''' </summary>
    Dim TtReg0000                                                                       As Integer

    Dim TtReg0001                                                                       As Integer

    Dim TtReg0100                                                                       As Integer

    Dim TtReg0990                                                                       As Integer

    Dim TtRegK001                                                                       As Integer

    Dim TtRegK050                                                                       As Integer

    Dim TtRegK100                                                                       As Integer

    Dim TtRegK150                                                                       As Integer

    Dim TtRegK200                                                                       As Integer

    Dim TtRegK250                                                                       As Integer

    Dim TtRegK300                                                                       As Integer

    Dim TtRegK990                                                                       As Integer

    Dim TtReg9001                                                                       As Integer

    Dim TtReg9900                                                                       As Integer

    Dim TtReg9990                                                                       As Integer

    Dim TtReg9999                                                                       As Integer

    ''' <summary>
    ''' Three further counters, kept apart from the per-code ones, whose suffixes 0, K and 9 match
    ''' the leading characters of the code groups above. They also start at 0.
    ''' </summary>
    Dim TtRegBl0                                                                        As Integer

    Dim TtRegBlK                                                                        As Integer

    Dim TtRegBl9                                                                        As Integer

    ''' <summary>
    ''' These format and mask strings start as empty strings rather than Nothing.
    ''' </summary>
    Dim CGCFormat                                                                       As String = ""

    Dim CGCMask                                                                         As String = ""

    Dim CeiFormat                                                                       As String = ""

    Dim CEImask                                                                         As String = ""

    Dim CPFFormat                                                                       As String = ""

    Dim CPFMask                                                                         As String = ""

    Dim codPessoaAnt                                                                    As Integer

    Dim atualiz                                                                         As Short

    ''' <summary>
    ''' Unlike most String fields here, dataResc and dataRescAnt have no initializer and start as
    ''' Nothing. The VB = operator treats Nothing as equal to "", but calling a String member such
    ''' as Length on them throws until they are assigned.
    ''' </summary>
    Dim dataResc                                                                        As String

    Dim dataRescAnt                                                                     As String

    Dim categ                                                                           As String = ""

    Dim ocorr                                                                           As String = ""

    Dim categAnt                                                                        As String = ""

    Dim iTpFolha                                                                        As Short

    ' Rubricas que são demonstrativos

    Dim vtRubGer()                                                                      As Object

    ''' <summary>
    ''' Nothing until sized by ReDim. NroCnpj below is a Short, so it cannot exceed 32767.
    ''' </summary>
    Dim vtCNPJ()                                                                        As Object

    Dim NroCnpj                                                                         As Short

    Dim vrTpPlano                                                                       As String = ""

    Dim vrCodGrupo                                                                      As Short

    Dim vrCodGrupoCtb                                                                   As Short

    ' Vetor de Responsaveis

    Dim vtResp()                                                                        As TD_Resp

    ''' <summary>
    ''' NroResp and LocResp are Shorts, so each is limited to -32768 through 32767, and both start
    ''' at 0.
    ''' </summary>
    Dim NroResp                                                                         As Short

    Dim LocResp                                                                         As Short

    Dim vtTpPess()                                                                      As Object

    Dim Lin                                                                             As Short


    ''' <summary>
    ''' These String arrays have no bounds and are Nothing until they are sized or assigned, so
    ''' UBound or For Each on them fails before that.
    ''' </summary>
    Dim vtTpMDO()                                                                       As String

    Dim vtTpCodReceb()                                                                  As String

    ''' <summary>
    ''' Starts empty rather than Nothing, so it can be compared or concatenated before its first
    ''' assignment.
    ''' </summary>
    Dim sK300ContaContabil                                                              As String = ""

    Dim vtTpPessoa()                                                                    As String

    ''' <summary>
    ''' DebuggerNonUserCode makes the debugger step over this constructor. The implicit base
    ''' constructor runs first, then every field initializer above, then InitializeComponents, so
    ''' setup code there can already use the As New objects.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponents()
    End Sub

End Class
