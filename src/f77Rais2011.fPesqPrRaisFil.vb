' Loads the per-branch parameters used by the RAIS generation into form-level arrays and checks
' their values. It counts the FILIAL rows for the current company, or for every company in
' tbEmpUnif when unified processing is checked, and sizes vtPrFil and vtFil from that count. It
' then walks those branches ordered by company and branch number, and copies each branch's
' PARAMETRO_FILIAL rows with sequence 20 to 68 into fixed columns of vtPrFil. The first branch
' that lacks a mandatory parameter or holds an invalid value stops the scan with a message. The
' function returns 0 on success and -1 on any failure.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Management
Imports ADODB

Partial Friend Class f77Rais2011
	Inherits VBLibrary.VB6Form

	''' <summary>
	''' Reads sCodEmp, tbEmpUnif and chkProcUnif from the form and writes the shared members Sql,
	''' NroFil, vtPrFil and vtFil, so those arrays are replaced on every call.
	''' </summary>
	Private Function fPesqPrRaisFil() As Short
        On Error GoTo lTrataErro

        Dim xRs As ADODB.Recordset
        Dim xRs1 As ADODB.Recordset

        ' Starts at 0 and is only ever set to -1, so any failure path below makes the function
        ' return -1.
        Dim iRetorno As Short = 0

        Dim iRet As Short

        Dim iPar As Short
        Dim Nr As Short

        Dim iL As Short

        Dim iErr As Short
        ' Validation flag: it starts at 0 and only ever becomes -1. It is not reset between
        ' branches, but the scan stops at the first branch that sets it.
        Dim iCount As Short

        ' Cleared first so that an error raised before the count query leaves the branch count at
        ' 0.
        NroFil = 0

        iErr = 0
        ' 1-based row index into vtPrFil and vtFil, advanced once per branch, so row 0 of both
        ' arrays is never used.
        Nr = 0
        '===============================================================================================
        '=Função que pesquisa todos os Parâmetros de Filial p/ Rotina de Cálculo Rescisório
        '===============================================================================================
        '** Filial

        Sql = "SELECT Count(*) AS C FROM FILIAL WHERE"
        ' Unified mode joins every company from index 1 upward into one OR group. For example,
        ' codes 01 and 02 give " (filCodEmpresa = '01' OR filCodEmpresa = '02' )".
        If chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
            ' Single quotes are doubled so a code containing an apostrophe stays inside the SQL
            ' literal.
            Sql = Sql & "  filCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Else
            For iL = 1 To VBLibrary.VB6ArrayMethods.UBound6(tbEmpUnif, 1)
                If iL = 1 Then
                    Sql = Sql & " (filCodEmpresa = '" & Replace(tbEmpUnif(iL), "'", "''") & "'"
                Else
                    Sql = Sql & " OR filCodEmpresa = '" & Replace(tbEmpUnif(iL), "'", "''") & "'"
                End If
            Next iL
            Sql = Sql & " )"
        End If

        xRs = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)

        ' The upper bound equals the branch count, so 3 branches give rows 0..3 and Nr runs 1..3.
        ' The second query below must use the same filter, or Nr could pass the bound. Column 10
        ' is never filled by this function.
        ReDim vtPrFil(xRs.Fields("c").Value, 34)
        ReDim vtFil(xRs.Fields("c").Value)

        ' Kept for the final check that the number of branches actually read matches this count.
        NroFil = xRs.Fields("c").Value

        ' Same filter as the count query. The ORDER BY fixes which branch lands in each row of
        ' vtPrFil.
        Sql = "SELECT * FROM FILIAL WHERE"
        If chkProcUnif.Value = VBLibrary.VBRUN.CheckBoxConstants.vbUnchecked Then
            Sql = Sql & "  filCodEmpresa = '" & Replace(sCodEmp, "'", "''") & "'"
        Else
            For iL = 1 To VBLibrary.VB6ArrayMethods.UBound6(tbEmpUnif, 1)
                If iL = 1 Then
                    Sql = Sql & " (filCodEmpresa = '" & Replace(tbEmpUnif(iL), "'", "''") & "'"
                Else
                    Sql = Sql & " OR filCodEmpresa = '" & Replace(tbEmpUnif(iL), "'", "''") & "'"
                End If
            Next iL
            Sql = Sql & " )"
        End If
        Sql = Sql & " ORDER BY filCodEmpresa, filNroFilial ASC"

        ' The count recordset is closed before the variable is reused for the branch list.
        xRs.Close()
        xRs = Nothing
        xRs = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)

        '** Lê todas os Parâmetros de Filiais definidos para verba em vtPrFil
        Do While Not xRs.EOF
            '* Regra Básica Cálculo PPP  = 1 - Mês/Ano Base
            '**                        = 2 - Consulta Tipo de Trabalhador
            '**                        = 3 - Cnpj Tomador/Obra de Construção
            '**                        = 4 - CEI da Obra de Construção

            '* Regra Básica Cálculo Rais   - para período de 2001 a 2003
            '**                           = 5a - Descrição Registrada  => N
            '**                           = 5b - Descrição Registrada  => Conteúdo da Variável de Usuário

            '* Regra Básica Cálculo Rais   - para período de 2004 até ???
            '**                           = 6 - Descrição Registrada  => N
            '**                           = 7 - Descrição Registrada  => Conteúdo da Variável de Usuário
            '**                           = 8 - Define Sexo para Digitar Rais => 1 = Masculino, 2 = Feminino

            '* Regra Básica Cálculo Rais   - para rescisões a partir de 2008
            '**                           = 10 - Rais   => S - Processa, N - Não Processa
            '**                           = 14 - Calcula Feriados para Férias - S/N
            '**                           = 15 - Cartão Ponto Maquina Ach - S/N
            '**                           = 16 - Inativar Empr. Bloq. Ach  - S/N
            '**                           = 18 - Dia Fech Banco Horas
            '**                           = 19 - Prorrogação Banco Horas
            '**                           = 20 - Exceçoes Banco de Horas Mes 1 a 12
            '**                           = 21 - Sequencia de Cores

            '**                           = 50 - MINIMO COMISSAO PADRAO
            '**                           = 51 - MINIMO COMISSAO MOTOR
            '**                           = 52 - MINIMO COMISSAO PICKUP
            '**                           = 53 - MINIMO COMISSAO CAMIONETA
            '**                           = 54 - MINIMO COMISSAO ELETRO
            '**                           = 55 - MINIMO COMISSAO POUP
            '**                           = 56 - MINIMO COMISSAO DV
            '**                           = 57 - MINIMO COMISSAO REV
            '**                           = 58 - MINIMO COMISSAO SEGUROS
            '**                           = 59 - DT LIMITE COM FILIAL
            '**                           = 60 - CELULAR COM FILIAL
            '**                           = 61 - PREVENTIVA MOTOR
            '**                           = 62 - PREVENTIVA REVENDA
            '**                           = 63 - CELULAR REVENDA
            '**                           = 64 - RASTREADOR ALARME
            '**                           = 65 - RASTREADOR MOTOR
            '**                           = 66 - RASTREADOR ELETRO
            '**                           = 67 - PREVENTIVA ALARME
            '**                           = 68 - PREVENTIVA ELETRO
            '**                           = 33 - Controla Transp Mercadorias Terceiros

            '********************************************************************** 0A
            '* Parametros Válidos por Filial
            '**
            Sql = "SELECT * FROM PARAMETRO_FILIAL WHERE"
            Sql = Sql & " parFilCodEmpresa = '" & Replace(xRs.Fields("filCodEmpresa").Value & "", "'", "''") & "'"
            ' The branch number is inserted without quotes, so it is used as a numeric literal.
            Sql = Sql & " AND parFilNroFilial = " & xRs.Fields("FilNroFilial").Value
            ' Sequences 20 through 68 inclusive, which covers the mandatory 20-32 block, 33 and
            ' the 50-68 block.
            Sql = Sql & " AND (parFilNroSequencial > 19 AND parFilNroSequencial < 69)"
            ' Closes the previous branch's recordset before the next query. On the first branch
            ' xRs1 is still Nothing.
            If Not xRs1 Is Nothing Then
                xRs1.Close()
            End If
            xRs1 = Nothing
            xRs1 = CR77LibLogin.HSIS.BDConexao.Execute(Sql, , 0)

            ' Advances even when the branch has no parameter rows, so every branch occupies
            ' exactly one row.
            Nr = Nr + 1
            ' Only sequences 20-24 and 27-32 add to this counter, eleven in all. Sequences 25, 26,
            ' 33 and 50-68 are optional and are not counted.
            iPar = 0  '0A amostra a Qtde total de Parametros da Filial

            Do While Not xRs1.EOF
                ' Only assigned inside the parameter loop, so it is set for a branch only when
                ' that branch has at least one parameter row.
                vtFil(Nr) = xRs.Fields("FilNroFilial").Value

                ' Each sequence has a fixed column, and a null value is stored as an empty string.
                ' The mapping is not always offset by 19: for example, 29 goes to column 11, 33
                ' goes to column 34, and 50 goes to column 15.
                Select Case xRs1.Fields("parFilNroSequencial").Value
                    Case 20
                        ' Sequences 20 to 23 must pass the numeric test, or the branch is flagged.
                        vtPrFil(Nr, 1) = If(IsDBNull(xRs1.Fields("parFilConteudoParam").Value), "", Trim(xRs1.Fields("parFilConteudoParam").Value))
                        '*** Validar Tabela de Generos
                        If Not VBLibrary.VB6Methods.IsNumeric6(vtPrFil(Nr, 1)) Then iCount = -1
                        iPar = iPar + 1

                    Case 21
                        vtPrFil(Nr, 2) = If(IsDBNull(xRs1.Fields("parFilConteudoParam").Value), "", Trim(xRs1.Fields("parFilConteudoParam").Value))
                        '*** Validar Tabela de Modelos /  Bloqueio p/ Categorias Inativas?
                        If Not VBLibrary.VB6Methods.IsNumeric6(vtPrFil(Nr, 2)) Then iCount = -1
                        iPar = iPar + 1

                    Case 22
                        vtPrFil(Nr, 3) = If(IsDBNull(xRs1.Fields("parFilConteudoParam").Value), "", Trim(xRs1.Fields("parFilConteudoParam").Value))
                        '*** Validar ***  Validação ???? é para cidade
                        '**              Selecione o Cód. de Origem da Resc.??
                        If Not VBLibrary.VB6Methods.IsNumeric6(vtPrFil(Nr, 3)) Then iCount = -1
                        iPar = iPar + 1

                    Case 23
                        vtPrFil(Nr, 4) = If(IsDBNull(xRs1.Fields("parFilConteudoParam").Value), "", Trim(xRs1.Fields("parFilConteudoParam").Value))
                        '*** Largura da Impressão Controlada => 01 = 66 linhas, 02 = 83 linhas
                        If Not VBLibrary.VB6Methods.IsNumeric6(vtPrFil(Nr, 4)) Then iCount = -1
                        iPar = iPar + 1

                    Case 24
                        ' Upper-cased before the test, so a stored "s" is accepted as "S". Any
                        ' value other than S or N flags the branch.
                        vtPrFil(Nr, 5) = If(IsDBNull(xRs1.Fields("parFilConteudoParam").Value), "", UCase(Trim(xRs1.Fields("parFilConteudoParam").Value)))
                        '*** Validação do Conteudo digitado
                        If vtPrFil(Nr, 5) <> "S" And vtPrFil(Nr, 5) <> "N" Then iCount = -1
                        iPar = iPar + 1

                    Case 25
                        vtPrFil(Nr, 6) = If(IsDBNull(xRs1.Fields("parFilConteudoParam").Value), "", Trim(xRs1.Fields("parFilConteudoParam").Value))

                    Case 26
                        vtPrFil(Nr, 7) = If(IsDBNull(xRs1.Fields("parFilConteudoParam").Value), "", Trim(xRs1.Fields("parFilConteudoParam").Value))

                    Case 27
                        vtPrFil(Nr, 8) = If(IsDBNull(xRs1.Fields("parFilConteudoParam").Value), "", Trim(xRs1.Fields("parFilConteudoParam").Value))
                        '*** Controle de afastamento => 01 = Limites de Exceção; 02 = Conta Horas
                        If vtPrFil(Nr, 8) <> "1" And vtPrFil(Nr, 8) <> "2" Then iCount = -1
                        iPar = iPar + 1

                    Case 28
                        vtPrFil(Nr, 9) = If(IsDBNull(xRs1.Fields("parFilConteudoParam").Value), "", UCase(Trim(xRs1.Fields("parFilConteudoParam").Value)))
                        '*** Validação do Conteudo digitado
                        If vtPrFil(Nr, 9) <> "S" And vtPrFil(Nr, 9) <> "N" Then iCount = -1
                        iPar = iPar + 1

                    Case 29
                        vtPrFil(Nr, 11) = If(IsDBNull(xRs1.Fields("parFilConteudoParam").Value), "", UCase(Trim(xRs1.Fields("parFilConteudoParam").Value)))
                        '*** Validação do Conteudo digitado
                        If vtPrFil(Nr, 11) <> "S" And vtPrFil(Nr, 11) <> "N" Then iCount = -1
                        iPar = iPar + 1

                    Case 30
                        vtPrFil(Nr, 12) = If(IsDBNull(xRs1.Fields("parFilConteudoParam").Value), "", UCase(Trim(xRs1.Fields("parFilConteudoParam").Value)))
                        If vtPrFil(Nr, 12) <> "S" And vtPrFil(Nr, 12) <> "N" Then iCount = -1
                        iPar = iPar + 1

                    Case 31
                        vtPrFil(Nr, 13) = If(IsDBNull(xRs1.Fields("parFilConteudoParam").Value), "", UCase(Trim(xRs1.Fields("parFilConteudoParam").Value)))
                        If vtPrFil(Nr, 13) <> "S" And vtPrFil(Nr, 13) <> "N" Then iCount = -1
                        iPar = iPar + 1

                    Case 32
                        vtPrFil(Nr, 14) = If(IsDBNull(xRs1.Fields("parFilConteudoParam").Value), "", UCase(Trim(xRs1.Fields("parFilConteudoParam").Value)))
                        If vtPrFil(Nr, 14) <> "S" And vtPrFil(Nr, 14) <> "N" Then iCount = -1
                        iPar = iPar + 1

                    Case 33
                        ' Validated as S/N like the other flags, but it does not add to iPar, so a
                        ' missing row for 33 does not cause an error.
                        vtPrFil(Nr, 34) = If(IsDBNull(xRs1.Fields("parFilConteudoParam").Value), "", UCase(Trim(xRs1.Fields("parFilConteudoParam").Value)))
                        If vtPrFil(Nr, 34) <> "S" And vtPrFil(Nr, 34) <> "N" Then iCount = -1

                    Case 50
                        vtPrFil(Nr, 15) = If(IsDBNull(xRs1.Fields("parFilConteudoParam").Value), "", Trim(xRs1.Fields("parFilConteudoParam").Value))

                    Case 51
                        vtPrFil(Nr, 16) = If(IsDBNull(xRs1.Fields("parFilConteudoParam").Value), "", Trim(xRs1.Fields("parFilConteudoParam").Value))

                    Case 52
                        vtPrFil(Nr, 17) = If(IsDBNull(xRs1.Fields("parFilConteudoParam").Value), "", Trim(xRs1.Fields("parFilConteudoParam").Value))

                    Case 53
                        vtPrFil(Nr, 18) = If(IsDBNull(xRs1.Fields("parFilConteudoParam").Value), "", Trim(xRs1.Fields("parFilConteudoParam").Value))

                    Case 54
                        vtPrFil(Nr, 19) = If(IsDBNull(xRs1.Fields("parFilConteudoParam").Value), "", Trim(xRs1.Fields("parFilConteudoParam").Value))

                    Case 55
                        vtPrFil(Nr, 20) = If(IsDBNull(xRs1.Fields("parFilConteudoParam").Value), "", Trim(xRs1.Fields("parFilConteudoParam").Value))

                    Case 56
                        vtPrFil(Nr, 21) = If(IsDBNull(xRs1.Fields("parFilConteudoParam").Value), "", Trim(xRs1.Fields("parFilConteudoParam").Value))

                    Case 57
                        vtPrFil(Nr, 22) = If(IsDBNull(xRs1.Fields("parFilConteudoParam").Value), "", Trim(xRs1.Fields("parFilConteudoParam").Value))

                    Case 58
                        vtPrFil(Nr, 23) = If(IsDBNull(xRs1.Fields("parFilConteudoParam").Value), "", Trim(xRs1.Fields("parFilConteudoParam").Value))

                    Case 59
                        vtPrFil(Nr, 24) = If(IsDBNull(xRs1.Fields("parFilConteudoParam").Value), "", Trim(xRs1.Fields("parFilConteudoParam").Value))
                        '** Valid
                        If Trim(vtPrFil(Nr, 24)) <> "" Then
                            If Not VBLibrary.VB6Methods.IsDate6(vtPrFil(Nr, 24)) Then iCount = -1
                        End If

                    Case 60
                        ' Trimmed and then cut to at most 14 characters. Sequences 62, 64 and 66
                        ' are handled the same way.
                        vtPrFil(Nr, 25) = If(IsDBNull(xRs1.Fields("parFilConteudoParam").Value), "", VB.Left(Trim(xRs1.Fields("parFilConteudoParam").Value), 14))

                    Case 61
                        vtPrFil(Nr, 26) = If(IsDBNull(xRs1.Fields("parFilConteudoParam").Value), "", Trim(xRs1.Fields("parFilConteudoParam").Value))

                    Case 62
                        vtPrFil(Nr, 27) = If(IsDBNull(xRs1.Fields("parFilConteudoParam").Value), "", VB.Left(Trim(xRs1.Fields("parFilConteudoParam").Value), 14))

                    Case 63
                        vtPrFil(Nr, 28) = If(IsDBNull(xRs1.Fields("parFilConteudoParam").Value), "", Trim(xRs1.Fields("parFilConteudoParam").Value))

                    Case 64
                        vtPrFil(Nr, 29) = If(IsDBNull(xRs1.Fields("parFilConteudoParam").Value), "", VB.Left(Trim(xRs1.Fields("parFilConteudoParam").Value), 14))

                    Case 65
                        vtPrFil(Nr, 30) = If(IsDBNull(xRs1.Fields("parFilConteudoParam").Value), "", Trim(xRs1.Fields("parFilConteudoParam").Value))

                    Case 66
                        vtPrFil(Nr, 31) = If(IsDBNull(xRs1.Fields("parFilConteudoParam").Value), "", VB.Left(Trim(xRs1.Fields("parFilConteudoParam").Value), 14))

                    Case 67
                        vtPrFil(Nr, 32) = If(IsDBNull(xRs1.Fields("parFilConteudoParam").Value), "", Trim(xRs1.Fields("parFilConteudoParam").Value))

                    Case 68
                        vtPrFil(Nr, 33) = If(IsDBNull(xRs1.Fields("parFilConteudoParam").Value), "", Trim(xRs1.Fields("parFilConteudoParam").Value))

                End Select
                xRs1.MoveNext()
            Loop

            ' A branch needs at least eleven counted rows and no validation failure. A branch
            ' missing sequence 23 reaches only 10 and fails. Because rows are counted rather than
            ' distinct sequences, a repeated sequence counts twice.
            If iPar < 11 Or iCount = -1 Then
                ' The message carries the branch number, its position in the scan, the counted
                ' parameters and the flag value, which identify the failing branch.
                iRet = CR77Lib.oErr.CR_Msg(297, 64, "Rais Filial: " & CStr(vtFil(Nr)) & " Nro.: " & CStr(Nr) & " Nro. Par.: " & CStr(iPar) & " Erro: " & CStr(iCount))
                iRetorno = -1
                iErr = -1
                ' Leaves the outer branch loop, so the remaining branches are not read and their
                ' rows stay empty.
                Exit Do
            End If
            xRs.MoveNext()
        Loop

        ' The count comparison runs only when no branch failed, so at most one message is shown
        ' per call.
        If iErr = 0 Then
            ' Nr equals NroFil only when the branch query returned as many rows as the count query
            ' reported.
            If Nr <> NroFil Then
                iRet = CR77Lib.oErr.CR_Msg(297, 64, "Rais")
                iRetorno = -1
            End If
        End If

lSai:
        ' Both recordsets are closed here on every exit path, including the error path that
        ' resumes at lSai.
        If Not xRs Is Nothing Then
            xRs.Close()
        End If

        If Not xRs1 Is Nothing Then
            xRs1.Close()
        End If
        xRs = Nothing
        xRs1 = Nothing

        fPesqPrRaisFil = iRetorno
        Exit Function
lTrataErro:
        ' The shared handler chooses the recovery. A result of 4 retries the failing statement, 5
        ' continues with the next one, and anything else returns -1 through the cleanup above.
        iRet = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração Rais: Parâm. Filial")
        Select Case iRet
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        iRetorno = -1
        Resume lSai
	End Function
	
End Class
