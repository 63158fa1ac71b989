' Resolves which companies and branches are consolidated under one unifying company and loads them
' into form-level arrays for later use. Company parameter 30 of the current company names the
' unifying company. Every company whose parameter 30 holds that same code goes into tbEmpUnif.
' Branch parameter 39 of those companies then fills the parallel arrays tbEmp, tbFil and tbFilUni.
' Any missing or blank parameter, or any code that does not resolve to an existing company or
' branch, shows a critical message and stops the build with a failure result.
Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports CR77Lib
Imports CR77LibLogin
Imports VBLibrary.VB6Methods

Partial Friend Class f76Dirf2007ES
    Inherits VBLibrary.VB6Form

    Public WithEvents txeDataEvento As VBLibrary.VB6MaskEdBox
    Public WithEvents Label14 As VBLibrary.VB6Label
    Public WithEvents Frame6 As VBLibrary.VB6Frame
    Public WithEvents txeCpfRespEst As VBLibrary.VB6MaskEdBox
    Public WithEvents Label10 As VBLibrary.VB6Label
    Public WithEvents Label11 As VBLibrary.VB6Label
    Public WithEvents Frame7 As VBLibrary.VB6Frame
    Public WithEvents txVal As VBLibrary.VB6TextBox
    Public WithEvents Label16 As VBLibrary.VB6Label
    Public WithEvents Label2 As VBLibrary.VB6Label
    Public WithEvents CMDialog1_old As VBLibrary.VB6CommonDialog
    Public WithEvents cmdRelEsp As VBLibrary.VB6CommandButton
    Public WithEvents cmdGera As VBLibrary.VB6CommandButton
    Public WithEvents CRTBAR1 As CRToolBar80.CRTBAR
    Public WithEvents PL1 As CRPLst80.PL
	Public WithEvents Shape1 As VBLibrary.VB6Shape
	Public WithEvents Label1 As VBLibrary.VB6Label
    Public WithEvents VB6Label1 As VBLibrary.VB6Label

    '   04/06/2012
    Private Function fMontaProcUnif() As Short

        Dim sSql As String

        ' One recordset is reused for all three queries. It is closed before each new Execute and
        ' finally at Fim_Monta.
        Dim rcUnif As ADODB.Recordset

        Dim iNumEmp As Short

        Dim iCtdr2 As Short

        Dim iCodErro As Short

        Dim sNomeEmpUnif As String, _
            sNomeFil As String

        ' Runtime errors go to TrataErro. The shared handler there decides whether to retry, skip
        ' or abort.
        On Error GoTo TrataErro

        sSql = ""

        ' Single quotes are doubled so the code stays inside its SQL literal. Only the first
        ' returned row is inspected.
        sSql = "SELECT * FROM PARAMETRO_EMPRESA " & _
               "WHERE parEmpCodEmpresa = '" & VB.Replace(HSIS.CodEmpresa, "'", "''") & "'"
        sSql = sSql & " AND parEmpNroSequencial = 30"
        sSql = sSql & " ORDER BY parEmpCodEmpresa ASC"

        rcUnif = HSIS.BDConexao.Execute(sSql)

        '   Testa Conteudo Parametro
        If Not rcUnif.EOF Then
            ' A missing row, a null value and a blank value all give the same message. Each
            ' returns True, which becomes -1 as a Short, so any nonzero result means failure.
            If Not IsDbNull(rcUnif.Fields("parEmpConteudoParam").Value) Then
                If VB.Trim(rcUnif.Fields("parEmpConteudoParam").Value) <> "" Then
                    sCodEmpUnif = VB.Trim(rcUnif.Fields("parEmpConteudoParam").Value)
                    ' A blank name means the parameter holds a code that matches no company.
                    sNomeEmpUnif = oModObj.CR_fBuscaEmpNome(sCodEmpUnif)
                    If VB.Trim(sNomeEmpUnif) = "" Then
                        Call MsgBox6("Empresa indicada pelo Parâmentro de Empresa 30 inexistente!", VB.MsgBoxStyle.Critical, "Crítica")
                        fMontaProcUnif = True
                        GoTo Fim_Monta
                    End If
                Else
                    Call MsgBox6("Parâmentro de Empresa 30 inexistente!", VB.MsgBoxStyle.Critical, "Crítica")
                    fMontaProcUnif = True
                    GoTo Fim_Monta
                End If
            Else
                Call MsgBox6("Parâmentro de Empresa 30 inexistente!", VB.MsgBoxStyle.Critical, "Crítica")
                fMontaProcUnif = True
                GoTo Fim_Monta
            End If
        Else
            Call MsgBox6("Parâmentro de Empresa 30 inexistente!", VB.MsgBoxStyle.Critical, "Crítica")
            fMontaProcUnif = True
            GoTo Fim_Monta
        End If

        ' Preenche tbEmpUnif
        sSql = "SELECT * FROM PARAMETRO_EMPRESA " & _
               "WHERE parEmpNroSequencial = 30"
        ' This matches companies by their parameter 30 value rather than by company code, so it
        ' collects every company that points at the same unifier.
        sSql = sSql & " AND parEmpConteudoParam='" & VB.Replace(sCodEmpUnif, "'", "''") & "'"

        rcUnif.Close()
        rcUnif = Nothing
        rcUnif = HSIS.BDConexao.Execute(sSql)

        iNumEmp = 0

        Do While Not rcUnif.EOF

            iNumEmp = iNumEmp + 1

            ' ReDim Preserve grows the array and keeps earlier codes. Filling starts at index 1,
            ' so element 0 is never set.
            ReDim Preserve tbEmpUnif(iNumEmp)

            tbEmpUnif(iNumEmp) = rcUnif.Fields("parEmpCodEmpresa").Value

            rcUnif.MoveNext()

        Loop

        ' With no companies found, the branch query below could not be built, so the routine stops
        ' here.
        If iNumEmp = 0 Then
            Call MsgBox6("Parâmentro de Empresa 30 inexistente!", VB.MsgBoxStyle.Critical, "Crítica")
            fMontaProcUnif = True
            GoTo Fim_Monta
        End If

        ' Filial de Matriz nas Empresas Unificadas

        ' Monta String para consulta do Cadastro de Filiais
        sSql = "SELECT * FROM PARAMETRO_FILIAL WHERE"
        ' The loop builds an OR list inside one parenthesis. For example, codes A and B give
        ' "(parFilCodEmpresa = 'A' OR parFilCodEmpresa = 'B')". The parentheses stay balanced
        ' because the check above guarantees at least one entry.
        For iCtdr2 = 1 To VBLibrary.VB6ArrayMethods.UBound6(tbEmpUnif, 1)
            If iCtdr2 = 1 Then
                sSql = sSql & " (parFilCodEmpresa = '" & VB.Replace(tbEmpUnif(iCtdr2), "'", "''") & "'"
            Else
                sSql = sSql & " OR parFilCodEmpresa = '" & VB.Replace(tbEmpUnif(iCtdr2), "'", "''") & "'"
            End If
        Next iCtdr2
        sSql = sSql & ")"
        sSql = sSql & " AND parFilNroSequencial = 39"
        sSql = sSql & " ORDER BY parFilCodEmpresa, parFilNroFilial ASC"

        rcUnif.Close()
        rcUnif = Nothing
        rcUnif = HSIS.BDConexao.Execute(sSql)
        ' Testa EOF
        If Not rcUnif.EOF Then
            ' iNumEmp is reset and reused as the count for the three branch arrays.
            iNumEmp = 0
            Do While Not rcUnif.EOF
                If Not IsDbNull(rcUnif.Fields("parFilConteudoParam").Value) Then
                    ' Testa conteudo
                    If VB.Trim(rcUnif.Fields("parFilConteudoParam").Value) <> "" Then
                        ' Seta Empresa
                        oModObj.CR_CodEmpresa = sCodEmpUnif
                        ' Testa se existe Filial Unificadora
                        sNomeFil = oModObj.CR_fGetNomeFilial(rcUnif.Fields("parFilConteudoParam").Value)
                        ' The lookup runs with CR_CodEmpresa set to the unifying company, so the
                        ' named branch must exist under that company. The caption shows the
                        ' offending company and branch.
                        If VB.Trim(sNomeFil) = "" Then
                            Call MsgBox6("Filial indicada pelo Parâmentro de Filial 39 inexistente!", VB.MsgBoxStyle.Critical, "Crítica ('" & rcUnif.Fields("parFilCodEmpresa").Value & "'-" & rcUnif.Fields("parFilNroFilial").Value & ")")
                            fMontaProcUnif = True
                            GoTo Fim_Monta
                        End If

                        iNumEmp = iNumEmp + 1

                        ' tbEmp, tbFil and tbFilUni are filled in step, so one index gives the
                        ' company, its branch and the unifying branch. Rows arrive sorted by
                        ' company, then branch.
                        ReDim Preserve tbEmp(iNumEmp)
                        ReDim Preserve tbFil(iNumEmp)
                        ReDim Preserve tbFilUni(iNumEmp)

                        tbEmp(iNumEmp) = rcUnif.Fields("parFilCodEmpresa").Value
                        tbFil(iNumEmp) = rcUnif.Fields("parFilNroFilial").Value
                        tbFilUni(iNumEmp) = rcUnif.Fields("parFilConteudoParam").Value
                    Else
                        Call MsgBox6("Parâmentro de Filial 39 inexistente!", VB.MsgBoxStyle.Critical, "Crítica ('" & rcUnif.Fields("parFilCodEmpresa").Value & "'-" & rcUnif.Fields("parFilNroFilial").Value & ")")
                        fMontaProcUnif = True
                        GoTo Fim_Monta
                    End If
                Else
                    Call MsgBox6("Parâmentro de Filial 39 inexistente!", VB.MsgBoxStyle.Critical, "Crítica ('" & rcUnif.Fields("parFilCodEmpresa").Value & "'-" & rcUnif.Fields("parFilNroFilial").Value & ")")
                    fMontaProcUnif = True
                    GoTo Fim_Monta
                End If

                rcUnif.MoveNext()

            Loop
        Else
            Call MsgBox6("Parâmentro de Filial 39 inexistente!", VB.MsgBoxStyle.Critical, "Crítica")
            fMontaProcUnif = True
            GoTo Fim_Monta
        End If

        ' 0 is the only success result. It is reached only when every branch row passed its
        ' checks.
        fMontaProcUnif = False

Fim_Monta:
        ' Cleanup also runs on every failure path, including aborts from the error handler.
        If rcUnif IsNot Nothing Then
            rcUnif.Close()
        End If
        rcUnif = Nothing

        sSql = ""

        Exit Function

TrataErro:
        ' CR_TrataErros picks the recovery. Code 4 retries the failing statement, and code 5
        ' continues with the next statement.
        iCodErro = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "MontaProcUnificado")
        Select Case iCodErro
            Case 4 : Resume
            Case 5 : Resume Next
        End Select
        ' Any other code marks failure and releases the recordset through Fim_Monta.
        fMontaProcUnif = True
        Resume Fim_Monta

    End Function
End Class
