' Prints one of six reports chosen by two option groups, always filtered to the current company.
' On load, the form sets its help and position, shows only the print and exit toolbar buttons, and
' builds the report manager with its preview settings. The toolbar handler then either unloads the
' form or runs the print routine, which uses that manager.
Option Strict Off
Option Explicit On

Imports VBLibrary

Imports VB = Microsoft.VisualBasic
Imports CR77Lib
Imports CR77LibView
Imports CR77LibRelats

''' <summary>
''' Report1 is also rebuilt in Form_Load, so printing uses the instance that has the preview
''' dimensions.
''' </summary>
Friend Class fInNrRegImp
	Inherits VB6Form

	'Variaveis do Gerenciador de Relatorios
	Dim Report1 As New CRRelMgr80.CRGerenciadorRelatorios

	Private Sub sImprime()
		
		
		On Error GoTo L1
		MousePointer = VBRUN.MousePointerConstants.vbHourglass
		
		Report1.LogOnServer(CR_oRegConexao.FonteDados, CR_oRegConexao.UserID, CR_oRegConexao.UserPWD)
		
        ' Index 0 reads INSTRNRCAD, index 1 INSTRNRFOL, and any other choice INSTRNRTAB; in each
        ' case opRegImp(0) picks the "p" report file and anything else the "u" file.
        If opTpAcomp(0).Value = True Then 'Cadastro de Colaboradores
            ' Doubling quotes keeps the company code inside the formula's quoted literal: a code
            ' A'B becomes 'A''B'.
            Report1.SelectionFormula = "{INSTRNRCAD.incCodEmpresa} = '" & Replace(HSIS.CodEmpresa, "'", "''") & "'"
            If opRegImp(0).Value = True Then 'Rest dos 30 registros iniciais
                Report1.ReportFileName = CR_f76MontaNomeExterno("rrincp", False, 0)
            Else
                Report1.ReportFileName = CR_f76MontaNomeExterno("rrincu", False, 0)
            End If
        ElseIf opTpAcomp(1).Value = True Then 'Fiha de Registros
            Report1.SelectionFormula = "{INSTRNRFOL.infCodEmpresa} = '" & Replace(HSIS.CodEmpresa, "'", "''") & "'"
            If opRegImp(0).Value = True Then 'Primeiros 30 registros 
                Report1.ReportFileName = CR_f76MontaNomeExterno("rrinfp", False, 0)
            Else
                Report1.ReportFileName = CR_f76MontaNomeExterno("rrinfu", False, 0)
            End If
        Else
            Report1.SelectionFormula = "{INSTRNRTAB.intCodEmpresa} = '" & Replace(HSIS.CodEmpresa, "'", "''") & "'"
            If opRegImp(0).Value = True Then 'Primeiros 30 registros 
                Report1.ReportFileName = CR_f76MontaNomeExterno("rrintp", False, 0)
            Else
                Report1.ReportFileName = CR_f76MontaNomeExterno("rrintu", False, 0)
            End If
        End If
		
		' The company name is escaped the same way before it is passed as the NomEmpr formula.
		Report1.SetFormula("NomEmpr= '" & Replace(HSIS.NomeEmpresa, "'", "''") & "'", 0)
		' On a False result the manager's own error code and message are shown, and control still
		' reaches L0.
		If Not Report1.Action(1) Then
			oErr.CR_ExibeErros(Report1.CodErro, Report1.MsgErro, vbCritical + vbOKOnly, "Impressão", 0)
		End If
		
L0: 
		MousePointer = VBRUN.MousePointerConstants.vbDefault
		Exit Sub
' Resume L0 ensures the hourglass pointer is reset even after an error.
L1: 
		oErr.CR_ExibeErros(Err.Number, Err.Description, vbCritical + vbOKOnly, "Impressão", 0)
		Resume L0
	End Sub
	
	Private Sub CRTBAR1_Clicado(ByVal button As VBLibrary.VB6Button) Handles CRTBAR1.Clicado
		
		On Error GoTo L1
		
		' Keys other than SAI and IMPRIME are ignored.
		Select Case button.Key
			Case "SAI"
                VB6Methods.Unload6(Me)
			Case "IMPRIME"
				sImprime()
		End Select
		Exit Sub
L1: 
        oErr.CR_ExibeErros(Err.Number, Err.Description, vbCritical + vbOKOnly, "Operação", 0)
    End Sub

    Private Sub Form_Load() Handles MyBase.Load

        'Seta o Help
        CR77Lib.setaHelpContextID(Me)

        'Centraliza o Form
        Call CR_s76CenterForm(Me)

        CRTBAR1.CR_MostraTitulo((HSIS.MostraTituloTBar))
        CRTBAR1.CR_SetBarra("0000001") 'Visualiza as opções Imprime e Sai

        'instanciando o objeto Gerenciador de Relatório
        Report1 = New CRRelMgr80.CRGerenciadorRelatorios
        'Chama a função que irá setar as dimensões do relatório e os parâmetros de configuração
        Call CR_s77SetRPreviewDim(Report1, "Impressão 30 Reg. Iniciais e Finais")
    End Sub

    Private Sub Form_Unload(ByRef Cancel As Short) Handles MyBase.Unload
    End Sub
End Class
