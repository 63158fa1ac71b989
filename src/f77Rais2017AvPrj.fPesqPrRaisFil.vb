' Loads per-branch parameters for the RAIS generation into the form-level arrays vtPrFil and
' vtFil. It first counts the branches of company sCodEmp, or of the companies in tbEmpUnif when
' chkProcUnif is checked, to size the arrays. It then reads those branches in company/branch order
' and, for each one, its PARAMETRO_FILIAL rows with sequence 20 to 68, storing each value in a
' fixed column of that branch's row. NroFil keeps the count. The function returns 0 on success and
' -1 when an error is handled or when the branches read differ from the count.
Partial Class f77Rais2017AvPrj
    Inherits VBLibrary.VB6Form

#Region "Declaração de Variaveis"
    '

#End Region

#Region "Diversas Funções"

    '.........................................................................
    ' Funcao: Pesquisar Parametros de filiais e armazenar em vetor vtPrFil
    '
    Private Function fPesqPrRaisFil() As Short
        ' rsFil is used first for the count query and then reused for the branch list; rsPrFil is
        ' reopened once per branch.
        Dim rsPrFil As ADODB.Recordset
        Dim rsFil As ADODB.Recordset
        Dim i, R, iErr As Short
        Dim iFor As Short
        Dim F_Erro As Short
        '
        On Error GoTo Trata_Erro
        '
        R = 0
        ' NroFil is reset before the count so that it never keeps a value from an earlier call if
        ' the count query fails.
        NroFil = 0
        '   Voltar procedimento sem erro encontrado.
        fPesqPrRaisFil = 0
        iErr = 0
        '
        'primeiro pega a quantidade de filiais para redim os vetores.
        Sql = "SELECT Count(*) AS C FROM FILIAL WHERE"
        '
        If chkProcUnif.Value = 0 Then
            ' Apostrophes are doubled so that a quote in the code cannot end the SQL literal, e.g.
            ' A'B becomes 'A''B'.
            Sql = Sql + "  filCodEmpresa = '" + Replace(sCodEmp, "'", "''") + "'"
        Else
            '
            For iFor = 1 To VBLibrary.VB6ArrayMethods.UBound6(tbEmpUnif, 1)
                If iFor = 1 Then
                    ' The first code opens the parenthesis and every later code adds an OR. With
                    ' tbEmpUnif(1)="01" and (2)="02" the clause becomes " (filCodEmpresa = '01' OR
                    ' filCodEmpresa = '02' )", closed by the line after the loop.
                    Sql = Sql + " (filCodEmpresa = '" + Replace(tbEmpUnif(iFor), "'", "''") + "'"
                Else
                    Sql = Sql + " OR filCodEmpresa = '" + Replace(tbEmpUnif(iFor), "'", "''") + "'"
                End If
            Next iFor
            '
            Sql = Sql + " )"
        End If
        '
        rsFil = HSIS.BDConexao.Execute(Sql)
        'dimensionar o vetor de fiais.
        ReDim vtPrFil(CInt(rsFil.Fields("c").Value), 35)
        ' ReDim without Preserve discards earlier contents. With a count of 3, vtPrFil gets rows 0
        ' to 3 and columns 0 to 35, and vtFil gets 0 to 3. R starts at 1, so row 0 is never
        ' filled.
        ReDim vtFil(CInt(rsFil.Fields("c").Value))
        ' Kept so that the end of the function can compare it with the number of branch rows
        ' actually read.
        NroFil = rsFil.Fields("c").Value
        '
        'Depois pega as filiais e por fim os parâmetros.
        Sql = "SELECT * FROM FILIAL WHERE"
        ' This WHERE clause must match the one in the count query, or the rows read would not
        ' match the size of the arrays.
        If chkProcUnif.Value = 0 Then
            Sql = Sql + "  filCodEmpresa = '" + Replace(sCodEmp, "'", "''") + "'"
        Else
            '
            For iFor = 1 To VBLibrary.VB6ArrayMethods.UBound6(tbEmpUnif, 1)
                If iFor = 1 Then
                    Sql = Sql + " (filCodEmpresa = '" + Replace(tbEmpUnif(iFor), "'", "''") + "'"
                Else
                    Sql = Sql + " OR filCodEmpresa = '" + Replace(tbEmpUnif(iFor), "'", "''") + "'"
                End If
            Next iFor
            Sql = Sql + " )"
        End If
        ' The ordering fixes which array row R each branch gets: by company, then by branch
        ' number.
        Sql = Sql + " ORDER BY filCodEmpresa, filNroFilial ASC"
        ' The count recordset is closed before rsFil is pointed at the branch list.
        rsFil.Close()
        rsFil = Nothing
        rsFil = HSIS.BDConexao.Execute(Sql)
        '
        While Not rsFil.EOF
            ' Parameters are selected per branch by company code and branch number, taken from the
            ' current rsFil row.
            Sql = "SELECT * FROM PARAMETRO_FILIAL WHERE"
            Sql = Sql & " parFilCodEmpresa = '" & Replace(CStr(rsFil.Fields("filCodEmpresa").Value), "'", "''") & "'"
            ' The branch number is joined without quotes, so it goes into the SQL as a number.
            Sql = Sql & " AND parFilNroFilial = " & rsFil.Fields("FilNroFilial").Value
            ' The bounds keep only sequences 20 to 68. Sequences 35 to 49 pass the filter but
            ' match no Case below, so they are skipped.
            Sql = Sql & " AND (parFilNroSequencial > 19 AND parFilNroSequencial < 69)"
            '
            If Not rsPrFil Is Nothing Then rsPrFil.Close()
            rsPrFil = Nothing
            rsPrFil = HSIS.BDConexao.Execute(Sql)
            '
            R = R + 1
            i = 0
            While Not rsPrFil.EOF
                ' vtFil(R) is written only inside the parameter loop, so a branch with no
                ' parameter rows leaves its vtFil entry at the value ReDim gave it.
                vtFil(R) = rsFil.Fields("FilNroFilial").Value
                '
                Select Case rsPrFil.Fields("parFilNroSequencial").Value
                    Case 20 'TIPO EMPLEADOR  - 01 para cia - 02 para seafarer
                        ' A NULL value becomes an empty string. Any other value is trimmed.
                        vtPrFil(R, 1) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value),
                                       "", Trim(rsPrFil.Fields("parFilConteudoParam").Value))
                        If Not VBLibrary.VB6Methods.IsNumeric6(vtPrFil(R, 1)) Then
                        End If
                        i = i + 1
                    Case 21 'Numero Registro no Min Trab
                        vtPrFil(R, 2) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value),
                                       "", Trim(rsPrFil.Fields("parFilConteudoParam").Value))
                        If Not VBLibrary.VB6Methods.IsNumeric6(vtPrFil(R, 2)) Then
                        End If
                        i = i + 1
                    Case 22 'Numero CEI 15 posições
                        vtPrFil(R, 3) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value),
                                       "", Trim(rsPrFil.Fields("parFilConteudoParam").Value))
                        If Not VBLibrary.VB6Methods.IsNumeric6(vtPrFil(R, 3)) Then
                        End If
                        '
                        i = i + 1
                    Case 23 ' nome pessoa responsável  por informações declaradas 50 pos.
                        vtPrFil(R, 4) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value),
                                       "", Trim(rsPrFil.Fields("parFilConteudoParam").Value))
                        If Not VBLibrary.VB6Methods.IsNumeric6(vtPrFil(R, 4)) Then
                        End If
                        '
                        i = i + 1
                    Case 24  'A empresa é uma Instiuçao Recl´gfs em Trab. ? S N
                        ' UCase makes the stored flag upper case, so a stored "s" is held as "S".
                        ' Sequences 28 to 34 do the same.
                        vtPrFil(R, 5) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value),
                                       "", UCase(Trim(rsPrFil.Fields("parFilConteudoParam").Value)))
                        If vtPrFil(R, 5) <> "S" And vtPrFil(R, 5) <> "N" Then
                        End If
                        '
                        i = i + 1
                    Case 25 'A empresa é do poder publico ? - 1 poder Pub. 0/branco outro
                        vtPrFil(R, 6) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value),
                                       "", Trim(rsPrFil.Fields("parFilConteudoParam").Value))
                        '
                    Case 26  'CNPJ
                        vtPrFil(R, 7) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value),
                                       "", Trim(rsPrFil.Fields("parFilConteudoParam").Value))
                        '
                    Case 27 'c/aprendiz - Leve 1 / Pesada 2 ou brancos
                        vtPrFil(R, 8) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value),
                                       "", Trim(rsPrFil.Fields("parFilConteudoParam").Value))
                        If vtPrFil(R, 8) <> "1" And vtPrFil(R, 8) <> "2" Then
                        End If
                        i = i + 1
                    Case 28  '% CSLL
                        vtPrFil(R, 9) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value),
                                       "", UCase(Trim(rsPrFil.Fields("parFilConteudoParam").Value)))
                        If vtPrFil(R, 9) <> "S" And vtPrFil(R, 9) <> "N" Then
                        End If
                        i = i + 1
                    Case 29  ' Trabalha NO SETOR Suc. S N
                        vtPrFil(R, 11) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value),
                                        "", UCase(Trim(rsPrFil.Fields("parFilConteudoParam").Value)))
                        If vtPrFil(R, 11) <> "S" And vtPrFil(R, 11) <> "N" Then
                        End If
                        '
                        i = i + 1
                    Case 30
                        'Setor Comercial
                        vtPrFil(R, 12) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value),
                                         "", UCase(Trim(rsPrFil.Fields("parFilConteudoParam").Value)))
                        If vtPrFil(R, 12) <> "S" And vtPrFil(R, 12) <> "N" Then
                        End If
                        '
                        i = i + 1
                    Case 31 'End da Empresa caso trab no setor S/N
                        vtPrFil(R, 13) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value),
                                         "", UCase(Trim(rsPrFil.Fields("parFilConteudoParam").Value)))
                        If vtPrFil(R, 13) <> "S" And vtPrFil(R, 13) <> "N" Then
                        End If
                        '
                        i = i + 1
                    Case 32  ' Inicio CC -  Setor industrial, Agricola, e Inicio Internet. S/N.
                        vtPrFil(R, 14) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value),
                                        "", UCase(Trim(rsPrFil.Fields("parFilConteudoParam").Value)))
                        If vtPrFil(R, 14) <> "S" And vtPrFil(R, 14) <> "N" Then
                        End If
                        '
                        i = i + 1
                    Case 33 'Zona INSS - NORMAL = 00 - ZONA FRANCA MANAUS =01
                        'ZONA FRANCA Macapa e Santana =02 / ZONA Esp as na Art 9 Decreto 3048 alter pelo 3265 de 1999 = 03
                        '     " Art 13 =04 - Reducao de Area com alíquota Rat" Art 99 =  06 -
                        vtPrFil(R, 34) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value),
                                         "", UCase(Trim(rsPrFil.Fields("parFilConteudoParam").Value)))
                        If vtPrFil(R, 34) <> "S" And vtPrFil(R, 34) <> "N" Then
                        End If
                        '
                    Case 34 ' codigo Centro Instit conforme GPS alterado em 11/06
                        vtPrFil(R, 35) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value),
                                         "", UCase(Trim(rsPrFil.Fields("parFilConteudoParam").Value)))
                        If vtPrFil(R, 35) < "00" Or vtPrFil(R, 35) > "06" Then
                        End If
                        '
                        i = i + 1
                    ' Sequences 50 to 68 are stored as trimmed text, or "" when NULL, with no case
                    ' change.
                    Case 50 'Data alter contrato social
                        vtPrFil(R, 15) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value),
                                         "", Trim(rsPrFil.Fields("parFilConteudoParam").Value))
                    Case 51 'numero ato decisão ADVI - MPAS - Em 29/10/99 Ministerio Prev Social alter p SRP
                        vtPrFil(R, 16) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value),
                                         "", Trim(rsPrFil.Fields("parFilConteudoParam").Value))
                    Case 52 'CNAE  deslig alt 06/2001
                        vtPrFil(R, 17) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value),
                                         "", Trim(rsPrFil.Fields("parFilConteudoParam").Value))
                    Case 53 'Codigo Aliquota RAT
                        vtPrFil(R, 18) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value),
                                         "", Trim(rsPrFil.Fields("parFilConteudoParam").Value))
                    Case 54 ' Número CEI Empresa
                        vtPrFil(R, 19) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value),
                                         "", Trim(rsPrFil.Fields("parFilConteudoParam").Value))
                    Case 55 'Endere Local Esrvico Obra
                        vtPrFil(R, 20) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value),
                                         "", Trim(rsPrFil.Fields("parFilConteudoParam").Value))
                    Case 56 ' Bairro Local Servico
                        vtPrFil(R, 21) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value),
                                         "", Trim(rsPrFil.Fields("parFilConteudoParam").Value))
                    Case 57 ' Municipio Obra
                        vtPrFil(R, 22) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value),
                                         "", Trim(rsPrFil.Fields("parFilConteudoParam").Value))
                    Case 58 'UF Localização Obra
                        vtPrFil(R, 23) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value),
                                         "", Trim(rsPrFil.Fields("parFilConteudoParam").Value))
                    Case 59 'Data de Inicio Obra
                        vtPrFil(R, 24) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value),
                                         "", Trim(rsPrFil.Fields("parFilConteudoParam").Value))
                        If Trim(vtPrFil(R, 24)) <> "" Then
                            ' The date check runs only when the trimmed value is not blank, so an
                            ' empty start date is kept as "".
                            If Not VBLibrary.VB6Methods.IsDate6(vtPrFil(R, 24)) Then
                            End If
                        End If
                    Case 60
                        ' Sequences 60, 62, 64 and 66 keep at most the first 14 characters of the
                        ' trimmed value. Sequences 61, 63, 65, 67 and 68 keep the whole value.
                        vtPrFil(R, 25) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value),
                                         "", Strings.Left(Trim(rsPrFil.Fields("parFilConteudoParam").Value), 14))
                    Case 61
                        '
                        vtPrFil(R, 26) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value),
                                         "", Trim(rsPrFil.Fields("parFilConteudoParam").Value))
                    Case 62
                        vtPrFil(R, 27) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value),
                                         "", Strings.Left(Trim(rsPrFil.Fields("parFilConteudoParam").Value), 14))
                    Case 63
                        '
                        vtPrFil(R, 28) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value),
                                         "", Trim(rsPrFil.Fields("parFilConteudoParam").Value))
                    Case 64
                        vtPrFil(R, 29) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value),
                                         "", Strings.Left(Trim(rsPrFil.Fields("parFilConteudoParam").Value), 14))
                    Case 65
                        '
                        vtPrFil(R, 30) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value),
                                         "", Trim(rsPrFil.Fields("parFilConteudoParam").Value))
                    Case 66
                        vtPrFil(R, 31) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value),
                                         "", Strings.Left(Trim(rsPrFil.Fields("parFilConteudoParam").Value), 14))
                    Case 67
                        '
                        vtPrFil(R, 32) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value),
                                         "", Trim(rsPrFil.Fields("parFilConteudoParam").Value))
                    Case 68
                        '
                        vtPrFil(R, 33) = If(IsDBNull(rsPrFil.Fields("parFilConteudoParam").Value),
                                         "", Trim(rsPrFil.Fields("parFilConteudoParam").Value))
                End Select
                ' Advances to the next parameter of the same branch. rsFil advances only after all
                ' of that branch's parameters are read.
                rsPrFil.MoveNext()
            End While
            rsFil.MoveNext()
        End While
        '
        'ERRONOS MANDA ALERTA DO LOTE.
        If iErr = 0 Then
            ' R differs from NroFil when the branch list returned a different number of rows than
            ' the count taken at the start. That case is routed to the batch alert at Err_Bar.
            If R <> NroFil Then
                ' GoTo skips FimFunc here, but Err_Bar jumps back to it, so cleanup still runs.
                GoTo Err_Bar
            End If
        End If

' Both the normal path and the error paths end here, so the recordsets are closed on every exit.
' rsPrFil is still Nothing when no branch row was read.
FimFunc:
        '
        If Not rsFil Is Nothing Then rsFil.Close()
        If Not rsPrFil Is Nothing Then rsPrFil.Close()
        '
        rsFil = Nothing
        rsPrFil = Nothing
        '
        Exit Function
Trata_Erro:
        ' The handler's return code chooses what happens next: 4 retries the failing statement
        ' with Resume, 5 continues at the statement after it, and any other value returns -1
        ' through FimFunc.
        F_Erro = oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Geração Rais: Parâm. Filial")
        Select Case F_Erro
            Case 4
                Resume
            Case 5
                Resume Next
        End Select
        '
        ' Voltar procedimento Com erro encontrado
        fPesqPrRaisFil = -1
        ' Resume FimFunc ends the error state and runs the recordset cleanup before exiting.
        Resume FimFunc
        '
Err_Bar:
        ' Err_Bar is reached by GoTo, not by an error, so it uses GoTo FimFunc rather than Resume
        ' to get to cleanup.
        F_Erro = CR77Lib.oErr.CR_Msg(297, 64, "Rais")
        'Voltar procedimento Com erro encontrado
        fPesqPrRaisFil = -1
        GoTo FimFunc
    End Function

#End Region

End Class   ' fim da classe FORM
