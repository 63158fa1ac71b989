' Builds the list of companies grouped under a unifying company, and for each of their branches,
' the branch of the unifying company it maps to. fMontaProcUnif reads company parameter 30 of the
' current company to get the unifying company code. It then collects every company whose parameter
' 30 holds that same code into tbEmpUnif. Next it reads branch parameter 39 for all of those
' companies and fills tbEmp, tbFil and tbFilUni in step. A missing or blank parameter, or a name
' lookup that comes back blank, shows a critical message and returns -1; success returns vbNormal.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VBLibrary
Imports VBLibrary.VB6Methods
Imports VBLibrary.VB6ArrayMethods

Imports ADODB
Imports CR77Lib
Imports CR77LibLogin
Partial Friend Class f76Dirf2007
    Inherits VBLibrary.VB6Form

    Public WithEvents Label10 As VBLibrary.VB6Label
    Public WithEvents Label11 As VBLibrary.VB6Label
    Public WithEvents Frame4 As VBLibrary.VB6Frame
    Public WithEvents Label14 As VBLibrary.VB6Label
    Public WithEvents CMDialog1_old As VBLibrary.VB6CommonDialog
    Public WithEvents cmdRelEsp As VBLibrary.VB6CommandButton
    Public WithEvents cmdGera As VBLibrary.VB6CommandButton
    Public WithEvents CRTBAR1 As CRToolBar80.CRTBAR
    Public WithEvents Shape1 As VBLibrary.VB6Shape
    Public WithEvents Label1 As VBLibrary.VB6Label

    '------------------------------------------------------------------------------------
    '
    '   Monta um array com as empresas associadas à empresa unificadora
    '
    '------------------------------------------------------------------------------------
    Private Function fMontaProcUnif() As Short

        Dim sSql As String
        Dim iCont As Short
        Dim iI As Short
        Dim sNomeEmpresaUnif As String
        Dim sNomeFilUnif As String
        Dim rs As ADODB.Recordset

        On Error GoTo TrataErro

        ' Single quotes in the code are doubled so the value stays inside the SQL string literal.
        sSql = "SELECT * FROM PARAMETRO_EMPRESA WHERE parEmpCodEmpresa = '" & Replace(HSIS.CodEmpresa, "'", "''") & "'"
        sSql = sSql & " AND parEmpNroSequencial = 30"
        sSql = sSql & " ORDER BY parEmpCodEmpresa ASC"

        rs = HSIS.BDConexao.Execute(sSql, , 0)

        ' Three cases give the same message: no row, a null value, or a blank value.
        If Not rs.EOF Then

            If Not IsDBNull(rs.Fields("parEmpConteudoParam").Value) Then

                If Trim(rs.Fields("parEmpConteudoParam").Value) <> "" Then

                    ' sCodEmpUnif is not a local, so it keeps this value after the function
                    ' returns, even if a later check fails.
                    sCodEmpUnif = Trim(rs.Fields("parEmpConteudoParam").Value)

                    'Verifica se empresa unificadora existe
                    sNomeEmpresaUnif = oModObj.CR_fBuscaEmpNome(sCodEmpUnif)

                    If Trim(sNomeEmpresaUnif) = "" Then
                        MsgBox6("Empresa indicada pelo Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
                        fMontaProcUnif = -1
                        GoTo Saida
                    End If

                Else
                    MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
                    fMontaProcUnif = -1
                    GoTo Saida
                End If
            Else
                MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
                fMontaProcUnif = -1
                GoTo Saida
            End If
        Else
            MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
            fMontaProcUnif = -1
            GoTo Saida
        End If

        ' The current company matches this query too, since its own parameter 30 holds the code.
        ' For example, if companies A and B both hold U, tbEmpUnif ends as (1)=A, (2)=B.
        sSql = "SELECT * FROM PARAMETRO_EMPRESA WHERE parEmpNroSequencial = 30"
        sSql = sSql & " AND parEmpConteudoParam='" & Replace(sCodEmpUnif, "'", "''") & "'"

        rs.Close()
        rs = Nothing
        rs = HSIS.BDConexao.Execute(sSql, , 0)
        iI = 0
        Do While Not rs.EOF

            iI = iI + 1

            ' Each row grows the array by one and index 0 is never filled, so the later loop runs
            ' from 1 to UBound6.
            ReDim Preserve tbEmpUnif(iI)
            tbEmpUnif(iI) = rs.Fields("parEmpCodEmpresa").Value

            rs.MoveNext()
        Loop

        ' This is reached when no stored value equals the trimmed code, for example when the
        ' stored value has surrounding spaces.
        If iI = 0 Then
            MsgBox6("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
            fMontaProcUnif = -1
            GoTo Saida
        End If

        'Verifica se empresa associada à unificadora possui a filial parametrizada
        sSql = "SELECT * FROM PARAMETRO_FILIAL WHERE"

        ' With A and B this builds "(parFilCodEmpresa = 'A' OR parFilCodEmpresa = 'B') AND
        ' parFilNroSequencial = 39". The parentheses make the sequence filter apply to every
        ' company.
        For iCont = 1 To UBound6(tbEmpUnif, 1)
            If iCont = 1 Then
                sSql = sSql & " (parFilCodEmpresa = '" & Replace(tbEmpUnif(iCont), "'", "''") & "'"
            Else
                sSql = sSql & " OR parFilCodEmpresa = '" & Replace(tbEmpUnif(iCont), "'", "''") & "'"
            End If
        Next iCont

        sSql = sSql & ")"
        sSql = sSql & " AND parFilNroSequencial = 39"
        sSql = sSql & " ORDER BY parFilCodEmpresa, parFilNroFilial ASC"

        rs.Close()
        rs = Nothing
        rs = HSIS.BDConexao.Execute(sSql, , 0)
        ' The query only has to return some row. A grouped company with no parameter 39 rows at
        ' all is not reported.
        If Not rs.EOF Then
            ' iI is reused here as the shared index for the three branch arrays.
            iI = 0
            Do While Not rs.EOF

                If Not IsDBNull(rs.Fields("parFilConteudoParam").Value) Then
                    If Trim(rs.Fields("parFilConteudoParam").Value) <> "" Then
                        ' Parameter 39 names a branch of the unified company, so that company is
                        ' set before the branch-name lookup.
                        oModObj.CR_CodEmpresa = sCodEmpUnif
                        sNomeFilUnif = oModObj.CR_fGetNomeFilial(rs.Fields("parFilConteudoParam").Value)
                        If Trim(sNomeFilUnif) = "" Then
                            MsgBox6("Filial indicada pelo Parâmentro de Filial 39 inexistente!",
                                    MsgBoxStyle.Critical, _
                                    "Crítica ('" & rs.Fields("parFilCodEmpresa").Value & "'-" & rs.Fields("parFilNroFilial").Value & ")")
                            fMontaProcUnif = -1
                            GoTo Saida
                        End If
                        ' One index links all three arrays. For example, tbEmp(2)=B, tbFil(2)=5
                        ' and tbFilUni(2)=1 means branch 5 of company B maps to branch 1 of the
                        ' unifying company.
                        iI = iI + 1
                        ' If a later row fails, the arrays keep the entries already added, and
                        ' CR_CodEmpresa stays set to the unifying company.
                        ReDim Preserve tbEmp(iI)
                        ReDim Preserve tbFil(iI)
                        ReDim Preserve tbFilUni(iI)
                        tbEmp(iI) = rs.Fields("parFilCodEmpresa").Value
                        tbFil(iI) = rs.Fields("parFilNroFilial").Value
                        tbFilUni(iI) = rs.Fields("parFilConteudoParam").Value
                    Else
                        MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica ('" & rs.Fields("parFilCodEmpresa").Value & "'-" & rs.Fields("parFilNroFilial").Value & ")")
                        fMontaProcUnif = -1
                        GoTo Saida
                    End If
                Else
                    MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica ('" & rs.Fields("parFilCodEmpresa").Value & "'-" & rs.Fields("parFilNroFilial").Value & ")")
                    fMontaProcUnif = -1
                    GoTo Saida
                End If

                rs.MoveNext()
            Loop
        Else
            MsgBox6("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica")
            fMontaProcUnif = -1
            GoTo Saida
        End If

        fMontaProcUnif = vbNormal

Saida:
        ' rs can still be Nothing here if the first Execute raised an error before it was
        ' assigned.
        If Not rs Is Nothing Then
            rs.Close()
        End If
        rs = Nothing
        sSql = ""
        Exit Function


TrataErro:

        ' Retry runs the failing line again and Ignore continues at the next line. Any other
        ' answer returns -1 and goes through the cleanup at Saida.
        Select Case oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "MontaProcUnificado")
            Case vbRetry
                Resume
            Case vbIgnore
                Resume Next
        End Select

        fMontaProcUnif = -1
        Resume Saida
    End Function
End Class
