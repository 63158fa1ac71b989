
' Builds the company and branch map for unified DIRF processing. Parameter 30 of the logged-in
' company gives the unified company code, which must resolve to a company name. Every company
' whose parameter 30 holds that same code is then collected. Branch parameter 39 of all those
' companies fills the parallel arrays tbEmp, tbFil and tbFilUni. fMontaProcUnif returns False on
' success and True after showing a message on any failure; all of its queries go through
' fAbreConsulta.
Partial Friend Class f76Dirf2018ES
	Inherits VBLibrary.VB6Form

	'=========================================================================
	' TELA DIRF 2018
	' Livro........: Regras da DIRF 2018
	' Tabelas......: PARAMETRO_EMPRESA e PARAMETRO_FILIAL
	'
	'-------------------------------------------------------------------------



    'VARIÁVEIS PARA EMPRESA UNIFICADA

    'VARIÁVEIS PARA CAPTURAR OS PARAMETROS DE FILIAL

    Private Function fMontaProcUnif() As Short

        Dim sSelect As String
        Dim iCodErro As Short
        Dim rw As ADODB.Recordset
        Dim i As Short
        Dim sEmpresasUnificadas As String
        Dim sFil As String
        Dim vEmp As New List(Of Object)

        On Error GoTo TrataErro

        sSelect = ""
        sEmpresasUnificadas = ""
        sFil = ""

        sSelect = "SELECT * FROM PARAMETRO_EMPRESA WHERE parEmpCodEmpresa = ?"
        sSelect = sSelect & " AND parEmpNroSequencial = 30"
        sSelect = sSelect & " ORDER BY parEmpCodEmpresa ASC"

        ' The trimmed login company code is bound to the single "?" placeholder by fAbreConsulta.
        rw = fAbreConsulta(sSelect, Trim(CR77LibLogin.HSIS.CodEmpresa))

        If Not rw.EOF Then
            If Not IsDBNull(rw.Fields("parEmpConteudoParam").Value) Then
                If Trim(rw.Fields("parEmpConteudoParam").Value) <> "" Then
                    ' sCodEmpUnif is kept at class level because the second query and the
                    ' branch-name lookup both depend on it.
                    sCodEmpUnif = Trim(rw.Fields("parEmpConteudoParam").Value)
                    sEmpresasUnificadas = CR77Lib.oModObj.CR_fBuscaEmpNome(sCodEmpUnif)

                    ' An empty name from CR_fBuscaEmpNome is taken to mean that the code does not
                    ' match any company.
                    If Trim(sEmpresasUnificadas) = "" Then
                        MsgBox("Empresa indicada pelo Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
                        fMontaProcUnif = True
                    Else

                        ' Only this branch reaches CapturaE; every failure branch above falls
                        ' through to GoTo Saida with the result already set to True.
                        GoTo CapturaE

                    End If
                Else
                    MsgBox("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
                    fMontaProcUnif = True
                End If
            Else
                MsgBox("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
                fMontaProcUnif = True
            End If
        Else
            MsgBox("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
            fMontaProcUnif = True
        End If

        GoTo Saida

CapturaE:

        'capturando as empresas unificadas (2... N)
        sSelect = "SELECT * FROM PARAMETRO_EMPRESA WHERE parEmpNroSequencial = 30"
        sSelect = sSelect & " AND parEmpConteudoParam=?"

        ' The first recordset is closed before rw is reused for the next query.
        rw.Close()
        rw = Nothing
        rw = fAbreConsulta(sSelect, sCodEmpUnif)

        i = 0
        ' tbEmpUnif is 1-based and element 0 is never filled. For example, three matching
        ' companies leave tbEmpUnif(1) to tbEmpUnif(3) filled and UBound equal to 3.
        Do While Not rw.EOF
            i = i + 1
            ' ReDim Preserve sets the upper bound to exactly i, so UBound below equals the number
            ' of rows read.
            ReDim Preserve tbEmpUnif(i)
            tbEmpUnif(i) = rw.Fields("parEmpCodEmpresa").Value

            rw.MoveNext()
        Loop

        If i = 0 Then
            MsgBox("Parâmentro de Empresa 30 inexistente!", MsgBoxStyle.Critical, "Crítica")
            fMontaProcUnif = True
            GoTo Saida
        End If

        'montando select para todas as filiais das empresas unificadas
        sSelect = "SELECT * FROM PARAMETRO_FILIAL WHERE"
        ' One placeholder is added per company, and vEmp receives the codes in the same order.
        ' With two companies the filter reads "(parFilCodEmpresa = ? OR parFilCodEmpresa = ?) AND
        ' parFilNroSequencial = 39".
        For i = 1 To UBound(tbEmpUnif)
            If i = 1 Then
                sSelect = sSelect & " (parFilCodEmpresa = ?"
            Else 'caso existam mais de 2 empresas unificadas
                sSelect = sSelect & " OR parFilCodEmpresa = ?"
            End If
            vEmp.Add(tbEmpUnif(i))
        Next i

        sSelect = sSelect & ")"
        sSelect = sSelect & " AND parFilNroSequencial = 39"
        sSelect = sSelect & " ORDER BY parFilCodEmpresa, parFilNroFilial ASC"

        rw.Close()
        rw = Nothing
        ' vEmp.ToArray() is passed as the whole ParamArray, so each code binds to its own
        ' placeholder in order.
        rw = fAbreConsulta(sSelect, vEmp.ToArray())

        If Not rw.EOF Then

            ' Limpa as variáveis
            i = 0

            ' Lê os dados
            Do While Not rw.EOF

                ' Verifica se o campo parFilConteudoParam é nulo
                If Not (IsDBNull(rw.Fields("parFilConteudoParam").Value)) Then

                    If Trim(rw.Fields("parFilConteudoParam").Value) <> "" Then

                        ' The current company is switched to the unified one so that the branch
                        ' number in the parameter is resolved within that company. Saida switches
                        ' it back.
                        CR77Lib.oModObj.CR_CodEmpresa = sCodEmpUnif
                        sFil = CR77Lib.oModObj.CR_fGetNomeFilial(rw.Fields("parFilConteudoParam").Value)

                        If Trim(sFil) = "" Then
                            MsgBox("Filial indicada pelo Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica ('" & rw.Fields("parFilCodEmpresa").Value & "'-" & rw.Fields("parFilNroFilial").Value & ")")
                            fMontaProcUnif = True
                            GoTo Saida
                        End If

                        ' Any invalid row aborts the whole run, so the arrays may be left holding
                        ' only the rows read before that point.
                        i = i + 1

                        ' The three arrays share index i: the source company, the source branch,
                        ' and the target branch in the unified company.
                        ReDim Preserve tbEmp(i)
                        ReDim Preserve tbFil(i)
                        ReDim Preserve tbFilUni(i)

                        tbEmp(i) = rw.Fields("parFilCodEmpresa").Value
                        tbFil(i) = rw.Fields("parFilNroFilial").Value
                        tbFilUni(i) = rw.Fields("parFilConteudoParam").Value

                    Else ' Senão, informa que a filial não foi preenchida e retorna TRUE

                        MsgBox("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica ('" & rw.Fields("parFilCodEmpresa").Value & "'-" & rw.Fields("parFilNroFilial").Value & ")")
                        fMontaProcUnif = True
                        GoTo Saida

                    End If

                Else ' Senão, informa que o parâmetro da filial não existe

                    MsgBox("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica ('" & rw.Fields("parFilCodEmpresa").Value & "'-" & rw.Fields("parFilNroFilial").Value & ")")
                    fMontaProcUnif = True
                    GoTo Saida

                End If

                rw.MoveNext()

            Loop

        Else ' Se não tem filial, informa que não tem filiais cadastradas e retorna TRUE

            MsgBox("Parâmentro de Filial 39 inexistente!", MsgBoxStyle.Critical, "Crítica")
            fMontaProcUnif = True

            GoTo Saida

        End If

        ' False is the only success result; every other exit sets True.
        fMontaProcUnif = False

Saida:
        ' Both the normal path and the error path (through Resume Saida) pass here, so the current
        ' company is always restored.
        CR77Lib.oModObj.CR_CodEmpresa = CR77LibLogin.HSIS.CodEmpresa

        ' rw can be Nothing if an error occurred while a recordset was being replaced.
        If Not rw Is Nothing Then
			rw.Close()
		End If

		rw = Nothing
		sSelect = ""

		Exit Function

TrataErro:

        ' CR_TrataErros decides the outcome: 4 retries the failing line, 5 continues after it, and
        ' any other code returns True and goes to Saida.
        iCodErro = CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "MontaProcUnificado")

        ' Se Resume estiver habilitado, permite retorno na mesma linha do Erro
        If iCodErro = 4 Then
            Resume  ' Se Resume Next estiver habilitado, permite retorno na linha posterior ao Erro
        ElseIf iCodErro = 5 Then
            Resume Next  ' Altera o valor de retorno para verdadeiro
        End If

        fMontaProcUnif = True

        Resume Saida

	End Function

    ''' <summary>
    ''' Runs sSql on the login connection, binding each value in order to a positional "?" as a
    ''' varchar input parameter, and returns the open recordset for the caller to close.
    ''' </summary>
    Private Function fAbreConsulta(ByVal sSql As String, ByVal ParamArray vValores() As Object) As ADODB.Recordset

        Dim cmd As New ADODB.Command
        Dim sValor As String

        cmd.ActiveConnection = CR77LibLogin.HSIS.BDConexao
        cmd.CommandText = sSql

        For Each v As Object In vValores
            sValor = CStr(v)
            ' The size is kept at 1 or more so that an empty value still gets a valid declared
            ' length.
            cmd.Parameters.Append(cmd.CreateParameter("", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, Len(sValor)), sValor))
        Next

        Return cmd.Execute()

    End Function

End Class
