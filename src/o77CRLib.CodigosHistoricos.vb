' Each function here looks up one value in the database through the shared connection
' CR77LibLogin.HSIS.BDConexao. It builds a SQL string by concatenation, doubling single quotes in
' text arguments and formatting dates through CR77Lib.oLib.CR_FormatData, then reads only the
' first row of the result. Results come back in one of two ways: as the return value, which is an
' empty string or zero when no row matches, or through ByRef parameters paired with a Boolean that
' reports whether the query ran. Every function closes its recordset at the shared Sair label,
' whether it finishes normally or arrives there from the error handler. CR_f77GetFolhaProcesso is
' the only function that decodes a value: it reads a bit-packed payroll-type column to decide
' whether a given process applies to that payroll.
Partial Class o77CRLib

    ''' <summary>
    ''' Finds one person's disease record for a company and an exact consultation date and time by
    ''' joining it to the disease catalog. It returns the catalog's CID code with every dot removed,
    ''' or an empty string when nothing matches or an error occurs. The date is formatted using the
    ''' class field mvarTipoBanco, whereas the history lookups below use HSIS.BDClasse.
    ''' </summary>
    Public Function CR_f77GetCodCid(ByVal pCodPessoa As Integer, ByVal pEmpExMed As String, ByVal pDtConsulta As String, ByVal pHoraConsulta As String) As String
        On Error GoTo ErroLeitura
        Dim vSql As String = ""
        Dim vRs As ADODB.Recordset


        ' The empty default is set before the query runs, so a failure at any later step still
        ' leaves an empty return value.
        CR_f77GetCodCid = ""
        vSql = "SELECT * FROM SAU_DOENCA_PESSOA, SAU_DOENCA"
        vSql = vSql & " WHERE "
        vSql = vSql & " sdpCodPessoa = " & pCodPessoa
        vSql = vSql & " AND sdcCodEmpresa = '" & Replace(pEmpExMed, "'", "''") & "'"
        vSql = vSql & " AND sdpCodDoenca = sdcCodDoenca"
        vSql = vSql & " AND sdpDataConsulta = " & CR77Lib.oLib.CR_FormatData(pDtConsulta, mvarTipoBanco)
        vSql = vSql & " AND sdpHoraConsulta ='" & Replace(pHoraConsulta, "'", "''") & "'"
        vRs = CR77LibLogin.HSIS.BDConexao.Execute(vSql, , 0)

        If Not vRs.EOF Then
            ' Prepending "" turns a Null CID into an empty string before Replace runs; for example
            ' "J45.0" becomes "J450".
            CR_f77GetCodCid = Replace("" & vRs.Fields("sdcCID").Value, ".", "")
        End If

' Both the normal path and Resume from the handler arrive here, and the Nothing check covers a
' failure that happens before the recordset was assigned.
Sair:
        If Not (vRs Is Nothing) Then
            vRs.Close()
        End If
        vRs = Nothing
        Exit Function
ErroLeitura:
        CR_f77GetCodCid = ""
        Resume Sair
    End Function

    ''' <summary>
    ''' Performs the reverse of CR_f77GetCodCid: given a company and a CID, it returns the
    ''' sdcCodDoenca of the first catalog row, or 0 when there is no match or an error. The CID is
    ''' compared exactly as passed, without the dot removal done above, so the caller must supply it
    ''' in the form stored in sdcCID.
    ''' </summary>
    Public Function CR_f77GetCodDoencaPeloCid(ByVal pEmpExMed As String, ByVal pCodCID As String) As Integer
        On Error GoTo ErroLeitura
        Dim vSql As String = ""
        Dim vRs As ADODB.Recordset


        CR_f77GetCodDoencaPeloCid = 0
        vSql = "SELECT * FROM SAU_DOENCA"
        vSql = vSql & " WHERE "
        vSql = vSql & " sdcCodEmpresa = '" & Replace(pEmpExMed, "'", "''") & "'"
        vSql = vSql & " AND sdcCID ='" & Replace(pCodCID, "'", "''") & "'"
        vRs = CR77LibLogin.HSIS.BDConexao.Execute(vSql, , 0)

        If Not vRs.EOF Then
            CR_f77GetCodDoencaPeloCid = vRs.Fields("sdcCodDoenca").Value
        End If

Sair:
        If Not (vRs Is Nothing) Then
            vRs.Close()
        End If
        vRs = Nothing
        Exit Function
ErroLeitura:
        CR_f77GetCodDoencaPeloCid = 0
        Resume Sair
    End Function

    ''' <summary>
    ''' Returns the person's current lodging. Only stays with no exit date qualify, and the newest
    ''' entry date comes first, so the first row is the latest open stay.
    ''' </summary>
    Public Function CR_f77GetCodAlojamento(ByVal pEmp As String, ByVal pCodPessoa As Integer) As String
        Dim vSql As String = ""
        Dim vRs As ADODB.Recordset

        On Error GoTo ErroLeitura
        vSql = "SELECT alvCodAlojamento FROM ALJ_VINC_ALOJAMENTO "
        vSql = vSql & " WHERE alvCodEmpresa='" & Replace(pEmp, "'", "''") & "'"
        vSql = vSql & " AND alvCodPessoa=" & pCodPessoa
        vSql = vSql & " AND alvDataSaida Is Null"
        vSql = vSql & " Order By alvDataEntrada DESC"
        vRs = CR77LibLogin.HSIS.BDConexao.Execute(vSql, , 0)
        If vRs.EOF Then
            CR_f77GetCodAlojamento = ""
        Else
            ' A Null code cannot be assigned to the String return value; the resulting error jumps
            ' to ErroLeitura, which returns an empty string.
            CR_f77GetCodAlojamento = vRs.Fields("alvCodAlojamento").Value
        End If

Sair:
        If Not (vRs Is Nothing) Then
            vRs.Close()
        End If
        vRs = Nothing
        Exit Function
ErroLeitura:
        CR_f77GetCodAlojamento = ""
        Resume Sair
    End Function

    ''' <summary>
    ''' pTipo picks both the key column and the returned column: 1 matches Codigo and returns
    ''' Denominacao, 2 matches iecCodIndicEconomico and returns iecDenominacao, and 3 matches Codigo
    ''' and returns EmailAutorizador. Any other pTipo runs no query and returns an empty string.
    ''' pTabela is placed into the SQL unquoted as the table name.
    ''' </summary>
    Public Function CR_f77GetDescrFinanc(pTipo As Short, pTabela As String, pCodItem As String) As String
        On Error GoTo ErroLeitura
        Dim vSql As String = ""
        ' This starts as Nothing so that the check at Sair still works when no branch executes a
        ' query.
        Dim vRs As ADODB.Recordset = Nothing

        CR_f77GetDescrFinanc = ""
        If pTipo = 1 Then
            vSql = "SELECT * FROM " & pTabela
            vSql = vSql & " WHERE Codigo='" & Replace(pCodItem, "'", "''") & "'"
            vRs = CR77LibLogin.HSIS.BDConexao.Execute(vSql, , 0)
            If Not vRs.EOF Then
                CR_f77GetDescrFinanc = vRs.Fields("Denominacao").Value
            End If
        ElseIf pTipo = 2 Then
            vSql = "SELECT * FROM " & pTabela
            vSql = vSql & " WHERE iecCodIndicEconomico='" & Replace(pCodItem, "'", "''") & "'"
            vRs = CR77LibLogin.HSIS.BDConexao.Execute(vSql, , 0)
            If Not vRs.EOF Then
                CR_f77GetDescrFinanc = vRs.Fields("iecDenominacao").Value
            End If
        ElseIf pTipo = 3 Then 'Autorizadores
            vSql = "SELECT * FROM " & pTabela
            vSql = vSql & " WHERE Codigo='" & Replace(pCodItem, "'", "''") & "'"
            vRs = CR77LibLogin.HSIS.BDConexao.Execute(vSql, , 0)
            If Not vRs.EOF Then
                CR_f77GetDescrFinanc = vRs.Fields("EmailAutorizador").Value
            End If
        End If

Sair:
        If Not (vRs Is Nothing) Then
            vRs.Close()
        End If
        vRs = Nothing
        Exit Function
ErroLeitura:
        CR_f77GetDescrFinanc = ""
        Resume Sair
    End Function

    ''' <summary>
    ''' Returns the contract extension end date from PESSOA_FUNC as text. "" &amp; turns a Null
    ''' column into an empty string, and an empty string is also returned when the person has no row
    ''' or the read fails.
    ''' </summary>
    Public Function CR_f77GetDtTermProrrogContr(pCodPessoa As Integer) As String
        On Error GoTo ErroLeitura
        Dim vSql As String
        Dim vRs As ADODB.Recordset

        vSql = "SELECT pfuDtTermProrrogContr FROM PESSOA_FUNC WHERE pfuCodPessoa = " & pCodPessoa
        vRs = CR77LibLogin.HSIS.BDConexao.Execute(vSql, , 0)
        If vRs.EOF Then
            CR_f77GetDtTermProrrogContr = ""
        Else
            CR_f77GetDtTermProrrogContr = "" & vRs.Fields("pfuDtTermProrrogContr").Value
        End If

Sair:
        If Not (vRs Is Nothing) Then
            vRs.Close()
        End If
        vRs = Nothing
        Exit Function
ErroLeitura:
        CR_f77GetDtTermProrrogContr = ""
        Resume Sair
    End Function

    ''' <summary>
    ''' True means only that the query completed. pDtResc stays empty when the person has no row or
    ''' when the stored value does not pass IsDate6. On failure, the error goes through
    ''' CR_TrataErros and the function returns False.
    ''' </summary>
    Public Function CR_f77GetDtRescisao(ByVal pCodPessoa As Integer, ByRef pDtResc As String) As Boolean
        Dim vSql As String = ""
        Dim vRs As ADODB.Recordset
        On Error GoTo ErroLeitura

        CR_f77GetDtRescisao = False
        pDtResc = ""

        vSql = "SELECT pffDtRescisao FROM PESSOA_FIS_FUNC "
        vSql = vSql & " WHERE pffCodPessoa = " & pCodPessoa
        vRs = CR77LibLogin.HSIS.BDConexao.Execute(vSql, , 0)
        If Not vRs.EOF Then
            If VBLibrary.VB6Methods.IsDate6(vRs.Fields("pffDtRescisao").Value) Then
                pDtResc = vRs.Fields("pffDtRescisao").Value
            End If
        End If

        CR_f77GetDtRescisao = True

Sair:
        If Not (vRs Is Nothing) Then
            vRs.Close()
        End If
        vRs = Nothing
        vSql = ""
        Exit Function
ErroLeitura:
        CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "BuscaDtRescisao")
        CR_f77GetDtRescisao = False
        Resume Sair
    End Function

    ''' <summary>
    ''' Maps a company and cost center to a lotação code through MAPA_CUSTO, trimming the stored
    ''' value. It returns an empty string when there is no mapping or the read fails.
    ''' </summary>
    Public Function CR_f77GetCodLotacao(ByVal pEmpLotac As String, ByVal pCodCCusto As String) As String
        On Error GoTo ErroLeitura
        Dim vSql As String = ""
        Dim vRs As ADODB.Recordset

        vSql = "SELECT mapCodLotacao FROM MAPA_CUSTO"
        vSql = vSql & " WHERE mapCodEmpresa = '" & Replace(pEmpLotac, "'", "''") & "' "
        vSql = vSql & " AND mapCodCentroCusto = '" & Replace(pCodCCusto, "'", "''") & "' "
        vRs = CR77LibLogin.HSIS.BDConexao.Execute(vSql, , 0)
        If vRs.EOF Then
            CR_f77GetCodLotacao = ""
        Else
            CR_f77GetCodLotacao = Trim(vRs.Fields("mapCodlotacao").Value)
        End If

Sair:
        If Not (vRs Is Nothing) Then
            vRs.Close()
        End If
        vRs = Nothing
        Exit Function

ErroLeitura:
        CR_f77GetCodLotacao = ""
        Resume Sair
    End Function

    ''' <summary>
    ''' pCodEmp is matched against dcrCodEmpresa in EMPRESA_DESCRITOR. The business line itself is
    ''' looked up under that descriptor's dcrCodEmpLotac, so the lotação is found under the company
    ''' code the descriptor points to rather than under pCodEmp directly.
    ''' </summary>
    Public Function CR_f77GetCodLinhaNeg(ByVal pCodEmp As String, ByVal pCodLotacao As String) As String
        Dim vSql As String
        Dim vRs As ADODB.Recordset
        On Error GoTo ErroLeitura

        vSql = "SELECT CodLinha" _
             & " FROM CAD_LINHA_NEGOCIO_LOTACAO, EMPRESA_DESCRITOR"

        ' The empty default is set before Execute, so the error path, which shows a message box
        ' through CR_ExibeErros and then resumes, still returns an empty string.
        CR_f77GetCodLinhaNeg = ""

        vSql = vSql & " WHERE dcrCodEmpresa= '" & Replace(pCodEmp, "'", "''") & "'" _
                    & " and dcrCodEmpLotac= CodEmpresa" _
                    & " and CodLotacao= '" & Replace(pCodLotacao, "'", "''") & "'"

        vRs = CR77LibLogin.HSIS.BDConexao.Execute(vSql, , 0)

        If Not vRs.EOF Then
            CR_f77GetCodLinhaNeg = "" & vRs.Fields("CodLinha").Value
        End If

Sair:
        If Not (vRs Is Nothing) Then
            vRs.Close()
        End If
        vRs = Nothing
        Exit Function
ErroLeitura:
        Call CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Busca Cód. Linha Negócio", vbOKOnly)
        Resume Sair
    End Function

    ' Para buscar o código do projeto, deve ser realizada a busca utilizando como parâmetro o '
    ' Centro de Custo e Linha de Negócio, com o Centro de Custo pode-se utilizar também o Código da '
    ' Empresa ao invés da separação mais o Código do Centro de Custo.                       
    ' Neste procedimento, foi utilizado o Código da Empresa pois foi preciso utilizar outro '
    ' procedimento para buscar a Linha de Negócio passando o Centro de Custo separado do Código '
    ' da Empresa                                                                            '
    ' Além disso, acredita-se que quando se deseja uma Linha de Negócio específica é desejável '
    ' que se conheça também o seu Projeto, que está relacionado automaticamente, assim pode-se '
    ' garantir qual é a Empresa que irá deslocar o colaborador por padrão '
    Public Function CR_f77GetCodProjetoLinhaNeg(ByVal pCodEmp As String, ByVal pCodCCusto As String, ByVal pCodLinha As String) As String
        Dim vSql As String
        Dim vRs As ADODB.Recordset
        On Error GoTo ErroLeitura

        ' All three keys must match exactly. The first CodProjeto found is returned, and an empty
        ' string is returned when there is none or after the error message has been shown.
        vSql = "SELECT CodProjeto" _
             & " FROM LINHA_NEGOCIO_PROJETO"

        CR_f77GetCodProjetoLinhaNeg = ""

        vSql = vSql & " WHERE CodEmpresa = '" & Replace(pCodEmp, "'", "''") & "'" _
                    & " and CodCentroCusto= '" & Replace(pCodCCusto, "'", "''") & "'" _
                    & " and CodLinha= '" & Replace(pCodLinha, "'", "''") & "'"

        vRs = CR77LibLogin.HSIS.BDConexao.Execute(vSql, , 0)

        If Not vRs.EOF Then
            CR_f77GetCodProjetoLinhaNeg = "" & vRs.Fields("CodProjeto").Value
        End If

Sair:
        If Not (vRs Is Nothing) Then
            vRs.Close()
        End If
        vRs = Nothing
        Exit Function
ErroLeitura:
        Call CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Busca Cód. Projeto (Linha Negócio)", vbOKOnly)
        Resume Sair
    End Function

    ''' <summary>
    ''' Reads the area code and name for a company's lotação by joining CAD_AREA_LOTACAO to CAD_AREA
    ''' on company and area. Both outputs are cleared first, so a lotação with no area returns True
    ''' with empty strings, and only a failed read returns False.
    ''' </summary>
    Public Function CR_f77GetCodNomeCadArea(ByVal pEmp As String, ByVal pCodLotacao As String, ByRef pCodArea As String, ByRef pDenomArea As String) As Boolean
        Dim vSql As String = ""
        Dim vRs As ADODB.Recordset
        On Error GoTo ErroLeitura

        CR_f77GetCodNomeCadArea = False
        pCodArea = ""
        pDenomArea = ""

        vSql = "SELECT CA.CodArea, CA.Denominacao FROM CAD_AREA CA, CAD_AREA_LOTACAO CAL"
        vSql = vSql & " WHERE CAL.CodEmpresa = '" & Replace(pEmp, "'", "''") & "'"
        vSql = vSql & " AND CAL.CodLotacao = '" & Replace(pCodLotacao, "'", "''") & "'"
        vSql = vSql & " AND CAL.CodEmpresa = CA.CodEmpresa"
        vSql = vSql & " AND CAL.CodArea = CA.CodArea"
        vRs = CR77LibLogin.HSIS.BDConexao.Execute(vSql, , 0)

        If Not vRs.EOF Then
            pCodArea = "" & vRs.Fields("CodArea").Value
            pDenomArea = "" & vRs.Fields("Denominacao").Value
        End If

        CR_f77GetCodNomeCadArea = True

Sair:
        If Not (vRs Is Nothing) Then
            vRs.Close()
        End If
        vRs = Nothing

        Exit Function
ErroLeitura:
        CR_f77GetCodNomeCadArea = False
        Resume Sair
    End Function

    ''' <summary>
    ''' Answers whether a process type applies to a payroll type: it returns 1 for yes and 2 for no.
    ''' It returns 0 only when the TIPOFOLHA row is missing or pTpProcesso does not end up as 1 to
    ''' 6. A Null or blank flag column leaves every decoded flag at 0, so the final selection then
    ''' returns 2.
    ''' </summary>
    Public Function CR_f77GetFolhaProcesso(ByVal pTpProcesso As Short, ByVal pEmp As String, ByVal pTpFol As String) As Short
        Dim vSql As String
        Dim vRs As ADODB.Recordset

        Dim vCodFolha As Short
        Dim viAdiant As Short
        Dim vFolhaS As Short
        Dim vFolhaJ As Short
        Dim viCont As Short

        Dim vTermoRescA As Short
        Dim vTermoRescI As Short

        Dim vValorEsocial As Short
        Dim vTpERescisao As Short

        vSql = ""
        On Error Resume Next

        CR_f77GetFolhaProcesso = 0

        'Buscar código válido para o Processo de Rescisão'
        If Left(CStr(pTpProcesso), 1) = 6 Then
            vTpERescisao = Val(Right(pTpProcesso, 1))
            pTpProcesso = 6
        End If

        vSql = "SELECT * FROM TIPOFOLHA WHERE tflCodEmpresa='" & Replace(pEmp, "'", "''") & "'"
        vSql = vSql & " AND tflCodFolha='" & Replace(pTpFol, "'", "''") & "'"
        vRs = CR77LibLogin.HSIS.BDConexao.Execute(vSql, , 0)
        If vRs.EOF Then ' se não encontra retorna inválido
            CR_f77GetFolhaProcesso = 0
            GoTo Sair
        Else
            If pTpProcesso = 6 Then
                If IsDBNull(vRs.Fields("tflESTpFolhaESocial").Value) Then
                    CR_f77GetFolhaProcesso = 0
                ElseIf Trim(vRs.Fields("tflESTpFolhaESocial").Value) = "" Then
                    CR_f77GetFolhaProcesso = 0
                Else
                    ' Subtype 1 accepts eSocial payroll types 1, 4, 5 and 6; subtype 2 accepts
                    ' only type 3. Any other subtype leaves vValorEsocial at 0.
                    If vTpERescisao = 1 Then
                        If vRs.Fields("tflESTpFolhaESocial").Value = 1 Or vRs.Fields("tflESTpFolhaESocial").Value = 4 Or vRs.Fields("tflESTpFolhaESocial").Value = 5 Or vRs.Fields("tflESTpFolhaESocial").Value = 6 Then
                            vValorEsocial = 1
                        Else
                            vValorEsocial = 0
                        End If
                    ElseIf vTpERescisao = 2 Then
                        If vRs.Fields("tflESTpFolhaESocial").Value = 3 Then
                            vValorEsocial = 1
                        Else
                            vValorEsocial = 0
                        End If
                    End If
                End If
            ElseIf IsDBNull(vRs.Fields("tflIdFolha2").Value) Then
                CR_f77GetFolhaProcesso = 0
            ElseIf Trim(vRs.Fields("tflIdFolha2").Value) = "" Then
                CR_f77GetFolhaProcesso = 0
            Else
                vCodFolha = vRs.Fields("tflIdFolha2").Value

                ' Decomposes vCodFolha into five bits from highest to lowest, subtracting each
                ' power of two that is present. For example, 19 = 16 + 2 + 1 sets vFolhaJ, vFolhaS
                ' and viAdiant and clears both termo flags. The decoding holds for stored values
                ' from 0 to 31.
                viCont = 4
                Do While viCont >= 0
                    If viCont = 4 Then
                        If vCodFolha >= 16 Then  'Rescisao
                            vFolhaJ = 1
                            vCodFolha = vCodFolha - 16
                        Else
                            vFolhaJ = 0
                        End If
                    ElseIf viCont = 3 Then
                        If vCodFolha >= 8 Then 'termo_rescA
                            vTermoRescA = 1
                            vCodFolha = vCodFolha - 8
                        Else
                            vTermoRescA = 0
                        End If
                    ElseIf viCont = 2 Then
                        If vCodFolha >= 4 Then 'termo_rescI
                            vTermoRescI = 1
                            vCodFolha = vCodFolha - 4
                        Else
                            vTermoRescI = 0
                        End If
                    ElseIf viCont = 1 Then
                        If vCodFolha >= 2 Then  'Salario
                            vFolhaS = 1
                            vCodFolha = vCodFolha - 2
                        Else
                            vFolhaS = 0
                        End If
                    ElseIf viCont = 0 Then
                        If vCodFolha >= 1 Then  'Adiantamento
                            viAdiant = 1
                            vCodFolha = vCodFolha - 1
                        Else
                            viAdiant = 0
                        End If
                    End If
                    viCont = viCont - 1
                Loop
            End If
        End If
        ' Process 1 reads bit 1 (adiantamento), process 2 reads bit 2 (salário), process 3 reads
        ' bit 8, process 4 reads bit 4, process 5 reads bit 16, and process 6 reads the eSocial
        ' result. With 19, processes 1, 2 and 5 return 1 while 3 and 4 return 2.
        If pTpProcesso = 1 Then
            If viAdiant = 1 Then
                CR_f77GetFolhaProcesso = 1
            Else
                CR_f77GetFolhaProcesso = 2
            End If
        ElseIf pTpProcesso = 2 Then
            If vFolhaS = 1 Then
                CR_f77GetFolhaProcesso = 1
            Else
                CR_f77GetFolhaProcesso = 2
            End If
        ElseIf pTpProcesso = 3 Then
            If vTermoRescA = 1 Then
                CR_f77GetFolhaProcesso = 1
            Else
                CR_f77GetFolhaProcesso = 2
            End If
        ElseIf pTpProcesso = 4 Then
            If vTermoRescI = 1 Then
                CR_f77GetFolhaProcesso = 1
            Else
                CR_f77GetFolhaProcesso = 2
            End If
        ElseIf pTpProcesso = 5 Then
            If vFolhaJ = 1 Then
                CR_f77GetFolhaProcesso = 1
            Else
                CR_f77GetFolhaProcesso = 2
            End If
        ElseIf pTpProcesso = 6 Then
            If vValorEsocial = 1 Then
                CR_f77GetFolhaProcesso = 1
            Else
                CR_f77GetFolhaProcesso = 2
            End If
        End If
' The missing-row GoTo and the normal path both end here. Close runs without a Nothing check, and
' under On Error Resume Next any error it raises is skipped.
Sair:
        vRs.Close()
        vRs = Nothing
        vSql = ""
    End Function

    ''' <summary>
    ''' Returns tflIdFolha1 of the payroll type as stored, converted to Short, without the bit
    ''' decoding applied to tflIdFolha2. It returns 0 when the row is missing or the column is Null.
    ''' </summary>
    Public Function CR_f77GetFolhaBeneficio(ByVal pEmp As String, ByVal pTpFol As String) As Short
        Dim vSql As String
        Dim vRs As ADODB.Recordset

        vSql = ""
        On Error Resume Next

        CR_f77GetFolhaBeneficio = 0

        vSql = "SELECT * FROM TIPOFOLHA WHERE tflCodEmpresa='" & Replace(pEmp, "'", "''") & "'"
        vSql = vSql & " AND tflCodFolha='" & Replace(pTpFol, "'", "''") & "'"
        vRs = CR77LibLogin.HSIS.BDConexao.Execute(vSql, , 0)
        If vRs.EOF Then ' se não encontra retorna inválido
            CR_f77GetFolhaBeneficio = 0
        Else
            If IsDBNull(vRs.Fields("tflIdFolha1").Value) Then
                CR_f77GetFolhaBeneficio = 0
            Else
                CR_f77GetFolhaBeneficio = vRs.Fields("tflIdFolha1").Value
            End If
        End If
        vRs.Close()
        vRs = Nothing
        vSql = ""

    End Function

    ''' <summary>
    ''' Works in two steps: it first reads the candidate's selection process from PESSOA_CANDIDATO,
    ''' then reads the cargo and lotação of that process from RES_PROC_SELETIVO. The result is True
    ''' only when both rows exist; otherwise the unassigned Boolean return stays False and the
    ''' outputs stay empty.
    ''' </summary>
    Public Function CR_f77GetCargoLotacaoCandidato(ByVal pCodPessoa As Integer, ByRef pCodLot As String, ByRef pCodcargo As String) As Boolean
        On Error GoTo ErroLeitura
        Dim vSql As String = ""
        Dim vRs As ADODB.Recordset
        Dim vCodProcSeletivo As String

        vCodProcSeletivo = ""
        vSql = "SELECT pcaCodProcSeletivo FROM PESSOA_CANDIDATO"
        pCodcargo = ""
        pCodLot = ""

        vSql = vSql & " WHERE pcaCodPessoa = " & pCodPessoa
        vRs = CR77LibLogin.HSIS.BDConexao.Execute(vSql, , 0)

        If Not vRs.EOF Then
            If Not IsDBNull(vRs.Fields("pcaCodProcSeletivo").Value) Then
                vCodProcSeletivo = vRs.Fields("pcaCodProcSeletivo").Value

                vSql = "SELECT * FROM RES_PROC_SELETIVO"
                vSql = vSql & " WHERE pslCodProcSeletivo = '" & Replace(vCodProcSeletivo, "'", "''") & "'"
                ' The first recordset is closed and released before vRs is reused, so Sair closes
                ' only the second one.
                vRs.Close()
                vRs = Nothing
                vRs = CR77LibLogin.HSIS.BDConexao.Execute(vSql, , 0)
                If Not vRs.EOF Then
                    pCodcargo = vRs.Fields("pslCodCargo").Value
                    pCodLot = vRs.Fields("pslCodLotacao").Value
                    CR_f77GetCargoLotacaoCandidato = True
                End If
            End If
        End If

Sair:
        If Not (vRs Is Nothing) Then vRs.Close()
        vRs = Nothing
        Exit Function
ErroLeitura:
        CR_f77GetCargoLotacaoCandidato = False
        Resume Sair
    End Function

    ''' <summary>
    ''' The strict &lt; finds the lotação that was in force before pDataF, with the newest entry
    ''' first. pCodEmp and pNroFilial do not enter the query. The function returns True even when no
    ''' earlier entry exists, leaving pCodLotacao empty.
    ''' </summary>
    Public Function CR_f77GetHistLotAnterior(ByVal pCodPessoa As Integer, ByVal pDataF As String, ByVal pCodEmp As String, ByVal pNroFilial As Short, ByRef pCodLotacao As String) As Boolean
        Dim vSql As String = ""
        Dim vRs As ADODB.Recordset
        On Error GoTo ErroLeitura

        CR_f77GetHistLotAnterior = False

        'VERIFICA HIST_LOTACAO DO MES 
        pCodLotacao = ""

        vSql = "SELECT hltCodLotacao "
        vSql = vSql & " FROM HIST_LOTACAO "
        vSql = vSql & " WHERE "
        vSql = vSql & " hltCodPessoa = " & pCodPessoa
        vSql = vSql & " AND hltDataEntrada < " & CR77Lib.oLib.CR_FormatData(pDataF, CR77LibLogin.HSIS.BDClasse)
        vSql = vSql & " ORDER BY hltDataEntrada DESC"
        vRs = CR77LibLogin.HSIS.BDConexao.Execute(vSql, , 0)

        If Not vRs.EOF Then
            pCodLotacao = vRs.Fields("hltCodLotacao").Value
        End If
        CR_f77GetHistLotAnterior = True

Sair:
        If Not (vRs Is Nothing) Then
            vRs.Close()
        End If
        vRs = Nothing

        Exit Function
ErroLeitura:
        CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Busca Hist.Lotação Anterior do Colaborador")
        pCodLotacao = ""
        CR_f77GetHistLotAnterior = False

        Resume Sair
    End Function

    ''' <summary>
    ''' Unlike CR_f77GetHistLotAnterior, this uses &lt;=, so an entry dated on pDataF itself counts
    ''' and its entry date is returned too. For example, with entries on 01/03 and 15/03 and pDataF
    ''' = 15/03, this function returns the 15/03 entry while the Anterior version returns the 01/03
    ''' one.
    ''' </summary>
    Public Function CR_f77GetHistLotPessoa(ByVal pCodPessoa As Integer, ByVal pDataF As String, ByVal pCodEmp As String, ByVal pNroFilial As Short, ByRef pCodLotacao As String, ByRef pDataEntrada As String) As Boolean
        Dim vSql As String = ""
        Dim vRs As ADODB.Recordset
        On Error GoTo ErroLeitura

        CR_f77GetHistLotPessoa = False

        'VERIFICA HIST_LOTACAO DO MES 
        pCodLotacao = ""
        pDataEntrada = ""

        vSql = "SELECT hltDataEntrada,hltCodLotacao "
        vSql = vSql & " FROM HIST_LOTACAO "
        vSql = vSql & " WHERE "
        vSql = vSql & " hltCodPessoa = " & pCodPessoa
        vSql = vSql & " AND hltDataEntrada <= " & CR77Lib.oLib.CR_FormatData(pDataF, CR77LibLogin.HSIS.BDClasse)
        vSql = vSql & " ORDER BY hltDataEntrada DESC"
        vRs = CR77LibLogin.HSIS.BDConexao.Execute(vSql, , 0)

        If Not vRs.EOF Then
            pCodLotacao = vRs.Fields("hltCodLotacao").Value
            pDataEntrada = vRs.Fields("hltDataEntrada").Value
        End If

        CR_f77GetHistLotPessoa = True

Sair:
        If Not (vRs Is Nothing) Then vRs.Close()
        vRs = Nothing

        Exit Function
ErroLeitura:
        CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Busca Lotação Anterior do Colaborador")
        pCodLotacao = ""
        pDataEntrada = ""
        CR_f77GetHistLotPessoa = False
        Resume Sair
    End Function

    ''' <summary>
    ''' Follows the same pattern on RGL_HISTORICO_SALARIAL: a strict &lt; on DataAlteracao with the
    ''' newest first returns the cargo held before pDataF. "" &amp; turns a Null CodCargo into an
    ''' empty string, and errors are reported through CR_TrataErros before the function returns
    ''' False.
    ''' </summary>
    Public Function CR_f77GetHistSalAnterior(ByVal pCodPessoa As Integer, ByVal pDataF As String, ByVal pCodEmp As String, ByVal pNroFilial As Short, ByRef pCodcargo As String) As Boolean
        Dim vSql As String = ""
        Dim vRs As ADODB.Recordset
        On Error GoTo ErroLeitura

        CR_f77GetHistSalAnterior = False

        'VERIFICA HIST_lotacao_salarial DO MES 
        pCodcargo = ""

        vSql = "SELECT * FROM RGL_HISTORICO_SALARIAL "
        vSql = vSql & " WHERE "
        vSql = vSql & " CodPessoa = " & pCodPessoa
        vSql = vSql & " AND DataAlteracao < " & CR77Lib.oLib.CR_FormatData(pDataF, CR77LibLogin.HSIS.BDClasse)
        vSql = vSql & " ORDER BY DataAlteracao DESC"
        vRs = CR77LibLogin.HSIS.BDConexao.Execute(vSql, , 0)

        If Not vRs.EOF Then
            pCodcargo = "" & vRs.Fields("CodCargo").Value
        End If

        CR_f77GetHistSalAnterior = True

Sair:
        If Not (vRs Is Nothing) Then vRs.Close()
        vRs = Nothing

        Exit Function
ErroLeitura:
        CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Busca Histórico de Cargo Anterior do Colaborador")
        pCodcargo = ""
        CR_f77GetHistSalAnterior = False
        Resume Sair
    End Function

End Class
