Option Strict Off
Option Explicit On

Partial Module CR77Lib

    Private oUltEntrada As New CR77LibEntrada

    ''' <summary>
    ''' Start of the module once the licence is checked: builds oModObj from HSIS and names
    ''' module 13.
    ''' </summary>
    Public Function CR_f77BootUp() As Boolean
        On Error GoTo TrataErro

        oModObj = New o77CRLib
        With oModObj
            .CR_Cnx = HSIS.BDConexao
            .CR_TpBanco = HSIS.BDClasse
            .CR_NroModulo = HSIS.NroModulo
            .CR_NroWSAtual = HSIS.NroEstacao
            .CR_UsrNome = HSIS.UsrNome
            .CR_UsrNivel = HSIS.UsrNivel
            .CR_DirSistema = HSIS.DiretorioRoot
        End With
        CR_vModulo(HSIS.NroModulo).Nome = "Rotinas Anuais/Especiais"

        CR_f77BootUp = True
        Exit Function

TrataErro:
        CR_s77ExibeMsg(Err, "Inicialização")
    End Function

    Public Function CR_fGetWindowsDir() As String
        Return Environment.GetFolderPath(Environment.SpecialFolder.Windows)
    End Function

    Public Function CR_fGetNomeComputador() As String
        Return Environment.MachineName
    End Function

    ''' <summary>
    ''' True when a program whose main window has the title pTitulo is running.
    ''' </summary>
    Public Function CR_f76Executando(ByVal pTitulo As String) As Boolean
        Return Process.GetProcesses().Any(Function(p) p.MainWindowTitle = pTitulo)
    End Function

    ''' <summary>
    ''' Asks every program whose main window has the title pTitulo to close.
    ''' </summary>
    Public Sub CR_sFechaModulo(ByVal pTitulo As String)
        For Each p As Process In Process.GetProcesses()
            If p.MainWindowTitle = pTitulo Then p.CloseMainWindow()
        Next
    End Sub

    ''' <summary>
    ''' Makes pArqHelp the help file of the application, which setaHelpContextID and ShowHelp read.
    ''' Version, window and product only name the window of the HTML Help viewer.
    ''' </summary>
    Public Sub f76AjustaHelp(ByVal pArqHelp As String, ByVal pVersao As String, ByVal pJanela As String, ByVal pProduto As String)
        App6.HelpFile = pArqHelp
    End Sub

    ''' <summary>
    ''' Milliseconds since the system started, as kernel32 GetTickCount.
    ''' </summary>
    Public Function GetTickCount() As Integer
        Return Environment.TickCount
    End Function

    ''' <summary>
    ''' As user32 GetLastInputInfo, for this application: dwTime is the GetTickCount of the last
    ''' keyboard or mouse message it received.
    ''' </summary>
    Public Function GetLastInputInfo(ByRef plii As LASTINPUTINFO) As Boolean
        plii.dwTime = oUltEntrada.Tick
        Return True
    End Function

    ''' <summary>
    ''' Appends one input parameter per value to pCmd, in order, typed after the value: text,
    ''' Double (numeric) or whole number.
    ''' </summary>
    Public Sub CR_sAddParam(ByVal pCmd As ADODB.Command, ByVal ParamArray pValores() As Object)
        For Each v As Object In pValores
            If TypeOf v Is String Then
                pCmd.Parameters.Append(pCmd.CreateParameter("", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, Len(v)), v))
            Else
                pCmd.Parameters.Append(pCmd.CreateParameter("", If(TypeOf v Is Double, ADODB.DataTypeEnum.adNumeric, ADODB.DataTypeEnum.adInteger), ADODB.ParameterDirectionEnum.adParamInput, 0, v))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Closes pRs when it is set and open; a recordset that is Nothing or already closed is left
    ''' alone.
    ''' </summary>
    Public Sub CR_sFechaRecordset(ByVal pRs As ADODB.Recordset)
        If Not pRs Is Nothing Then
            If pRs.State <> ADODB.ObjectStateEnum.adStateClosed Then pRs.Close()
        End If
    End Sub

End Module

Friend Class CR77LibEntrada
    Implements Windows.Forms.IMessageFilter

    Public Tick As Integer = Environment.TickCount

    Public Sub New()
        Windows.Forms.Application.AddMessageFilter(Me)
    End Sub

    Public Function PreFilterMessage(ByRef m As Windows.Forms.Message) As Boolean Implements Windows.Forms.IMessageFilter.PreFilterMessage
        ' WM_KEYFIRST..WM_KEYLAST and WM_MOUSEFIRST..WM_MOUSELAST
        If (m.Msg >= &H100 And m.Msg <= &H109) Or (m.Msg >= &H200 And m.Msg <= &H20E) Then Tick = Environment.TickCount
        Return False
    End Function
End Class
