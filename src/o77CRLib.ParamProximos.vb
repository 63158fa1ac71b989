' Looks up single values through the shared connection CR77LibLogin.HSIS.BDConexao. These include
' global and eSocial parameters, the next collaborator code, matrícula and eSocial matrícula, the
' next working day from a schedule calendar, equipment and manufacturer registrations, a
' supplier's ANS registry and CNPJ/CPF, rubrica data and a person's sex. Each method builds SQL
' text, executes it, reads only the first row and leaves through a cleanup label that closes the
' recordset. The error handlers reach that label with Resume. Failures come back as sentinel
' values ("", -1 or False), and some methods also report them through CR77Lib.oErr. String
' arguments are quoted with embedded single quotes doubled, while numeric arguments are
' concatenated as they are.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports VBLibrary
Imports VBLibrary.VB6
Imports VBLibrary.VB6Methods
Imports VBLibrary.VB6VariantMethods
Imports System.Windows.Forms
Imports VBLibrary.ADOSingle
Partial Friend Class o77CRLib
	
	'-----------------------------------------------------------------------
	Public Function CR_fGetParamGlobal(ByVal pNroParam As Short) As String
		'-----------------------------------------------------------------
		Dim vSql As String
        ' Returns parGloConteudoParam from the PARAMETRO_GLOBAL row whose sequence number equals
        ' pNroParam, or "" when no row matches or any error occurs; errors are swallowed without a
        ' message. For example, pNroParam 12 builds "... WHERE parGloNroSequencial=12".
        Dim rs As Recordset
        On Error GoTo Erro_Function

        vSql = "SELECT * FROM PARAMETRO_GLOBAL WHERE parGloNroSequencial=" & pNroParam

		CR_fGetParamGlobal = ""
        rs = CR77LibLogin.HSIS.BDConexao.Execute(vSql, , 0)
        If rs.EOF Then
            CR_fGetParamGlobal = ""
        Else
            ' Unlike CR_fGetParamGlobalESocial, the value is neither trimmed nor concatenated with
            ' "" first.
            CR_fGetParamGlobal = rs.Fields("parGloConteudoParam").Value
        End If

' Both the success path and the error handler end here, so the recordset is released once in one
' place; the Nothing check covers an Execute that failed before rs was assigned.
Fim_Function:
        If Not rs Is Nothing Then
            rs.Close()
        End If
        rs = Nothing
        Exit Function

Erro_Function:
        CR_fGetParamGlobal = ""
        ' Resume clears the active error and continues at cleanup, so the caller sees only the ""
        ' result.
        Resume Fim_Function

    End Function
	
	'-----------------------------------------------------------------------
	Public Function CR_fGetParamGlobalESocial(ByVal pNroParam As Short) As String
		'-----------------------------------------------------------------
		Dim vSql As String
        ' Same lookup as CR_fGetParamGlobal, but against PARAMETRO_ESOCIAL_GLOBAL, and the
        ' returned text is trimmed.
        Dim rs As Recordset
        On Error GoTo Erro_Function

        vSql = "SELECT * FROM PARAMETRO_ESOCIAL_GLOBAL WHERE parGloNroSequencial=" & pNroParam

		CR_fGetParamGlobalESocial = ""

        rs = CR77LibLogin.HSIS.BDConexao.Execute(vSql, , 0)
        If rs.EOF Then
            CR_fGetParamGlobalESocial = ""
        Else
            ' Concatenating with "" turns a NULL column into an empty string before Trim, so a
            ' NULL parameter returns "" without going through the error path.
            CR_fGetParamGlobalESocial = Trim("" & rs.Fields("parGloConteudoParam").Value)
        End If

Fim_Function:
        If Not rs Is Nothing Then
            rs.Close()
        End If
        rs = Nothing
        Exit Function

Erro_Function:
        CR_fGetParamGlobalESocial = ""
        Resume Fim_Function

    End Function
	
	'-----------------------------------------------------------------------
	Public Function CR_fGetProxCodColab() As Integer
		'-----------------------------------------------------------------
		Dim vSql As String
        ' Allocates the next collaborator code. It reads the highest pesCodPessoa already used,
        ' reads the counter ctlUltColab and proposes counter+1. The counter is written back only
        ' when the proposal is above every existing code; otherwise a warning is shown and -1
        ' returned with nothing updated. Example: max code 150 and counter 152 returns 153 and
        ' stores 153; max code 153 and counter 152 gives 153 >= 153, so the warning and -1.
        Dim rs As Recordset
		Dim vNewNumero, vUltNumero As Integer

        vSql = ""
        On Error GoTo Erro_Function
		
		'-- Último Código Atribuido
		vSql = "SELECT Max(pesCodPessoa) as M "
		vSql = vSql & " FROM PESSOA_PESS"
		
        rs = CR77LibLogin.HSIS.BDConexao.Execute(vSql, , 0)
        If rs.EOF Then
            vUltNumero = 0
        Else
            ' Max over a table with no rows yields one row holding NULL, so that case is treated
            ' as 0.
            If IsDBNull(rs.Fields("M").Value) Then
                vUltNumero = 0
            Else
                vUltNumero = rs.Fields("M").Value
            End If
        End If

        ' The first recordset is closed and cleared before rs is reused, so cleanup never closes
        ' it a second time.
        rs.Close()
        rs = Nothing

		' No WHERE clause: the counter is taken from whatever row comes first. If the table is
		' empty, reading the field at EOF raises an error and the handler returns -1.
		vSql = "SELECT * FROM CONTROLE_GLOBAL"

        rs = CR77LibLogin.HSIS.BDConexao.Execute(vSql, , 0)
        vNewNumero = rs.Fields("ctlUltColab").Value + 1
        rs.Close()
        'UPGRADE_NOTE: O objeto rs não será destruído até que a coleta de lixo ocorra. Clique aqui para obter mais informações.
        rs = Nothing

        If vUltNumero >= vNewNumero Then
            MsgBox6("O controle de numeração de colaboradores está inconsistente!", vbCritical, "Interno: Controle Global")
            CR_fGetProxCodColab = -1
        Else
            ' This UPDATE has no WHERE clause, so every row of CONTROLE_GLOBAL receives the new
            ' value.
            vSql = "UPDATE CONTROLE_GLOBAL "
            vSql = vSql & " SET ctlUltColab = " & vNewNumero
            CR77LibLogin.HSIS.BDConexao.Execute(vSql)
            CR_fGetProxCodColab = vNewNumero
        End If

Fim_Function:
		' On the normal path rs is already Nothing here, so this close only runs when an error
		' struck while a recordset was open.
		If Not(rs Is Nothing) Then
			rs.Close()
		End If
		'UPGRADE_NOTE: O objeto rs não será destruído até que a coleta de lixo ocorra. Clique aqui para obter mais informações.
		rs = Nothing
        Exit Function

Erro_Function:
        CR_fGetProxCodColab = -1
        ' The error is shown with critical style 16 and the caption "Interno: Controle Global";
        ' the function still returns -1.
        Dim i As Short = CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Interno: Controle Global")
        Resume Fim_Function
		
    End Function
	'-----------------------------------------------------------------------
	Public Function CR_fGetProxMatrESocial( _
                            ByVal pCodEmpresa As String) As Integer
		'-----------------------------------------------------------------
		Dim vSql As String
        ' Proposes, without writing anything, the next eSocial matrícula for pCodEmpresa. It
        ' starts one above the highest pffESMatrESocial among people with a MATRICULA_EXTERNA row
        ' in that company. When the existence check on ESO_REG_PRELIMINAR/matriculaESocial is not
        ' False, the result is also raised past that table's highest value for the company.
        ' Example: functional max 40 and preliminary max 45 gives 46; preliminary max 30 keeps 41.
        ' Errors show a message and return -1.
        Dim rs As Recordset
		Dim vNewNumero, vUltNumero As Integer

        vSql = ""
        On Error GoTo Erro_Function

		vSql = "SELECT Max(pffESMatrESocial) as M "
		' Comma join: the rows are tied together by the pffCodPessoa = mteCodPessoa condition in
		' the WHERE clause.
		vSql = vSql & " FROM PESSOA_FIS_FUNC, MATRICULA_EXTERNA"
		vSql = vSql & " WHERE pffCodPessoa = mteCodPessoa"
		vSql = vSql & " AND mteCodEmpresa = '" & Replace(pCodEmpresa, "'", "''") & "'"
		
        rs = CR77LibLogin.HSIS.BDConexao.Execute(vSql, , 0)
        If rs.EOF Then
            vUltNumero = 0
        Else
            If IsDBNull(rs.Fields("M").Value) Then
                vUltNumero = 0
            Else
                vUltNumero = rs.Fields("M").Value
            End If
        End If

        vNewNumero = vUltNumero + 1
		
		'Contador da tabela temporaria do esocial
		If CR77Lib.oModObj.CR_fGetExisteTabela("ESO_REG_PRELIMINAR","matriculaESocial")=False Then
			CR_fGetProxMatrESocial = vNewNumero
		Else
		
			' Closed before reuse so the second query's recordset can be assigned without leaving
			' the first one open.
			rs.Close()
			rs = Nothing

			vSql = "SELECT Max(matriculaESocial) as M "
			vSql = vSql & " FROM ESO_REG_PRELIMINAR"
			vSql = vSql & " WHERE CodEmpresa = '" & Replace(pCodEmpresa, "'", "''") & "'"
		
	        rs = CR77LibLogin.HSIS.BDConexao.Execute(vSql, , 0)
	        If rs.EOF Then
	            vUltNumero = 0
	        Else
	            If IsDBNull(rs.Fields("M").Value) Then
	                vUltNumero = 0
	            Else
	                vUltNumero = rs.Fields("M").Value
	            End If
	        End If

			' Takes the larger of the two candidates. A company with no rows in either source gets
			' 1, because both NULL maxima become 0.
			If vNewNumero > vUltNumero Then
				CR_fGetProxMatrESocial = vNewNumero
			Else
				vNewNumero =  vUltNumero + 1
				CR_fGetProxMatrESocial = vNewNumero
			End If
		End If

Fim_Function:
		If Not(rs Is Nothing) Then
			rs.Close()
		End If
		'UPGRADE_NOTE: O objeto rs não será destruído até que a coleta de lixo ocorra. Clique aqui para obter mais informações.
		rs = Nothing
        Exit Function

Erro_Function:
        CR_fGetProxMatrESocial = -1

        Dim i As Short = CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Próx.Matr.eSocial")
        Resume Fim_Function
		
    End Function
	'---------------------------------------------------------------------------------------
	Public Function CR_fGetProxDiaUtil(ByVal pEmp As String, _
                                        ByVal pData As String, _
                                        ByVal pCodPessoa As Integer, _
                                        ByRef pDataRet As String) As Boolean
		'---------------------------------------------------------------------
		Dim vSql As String
        ' Finds the first day, starting at pData, not covered by the person's schedule calendar.
        ' Calendar rows of the person's horário group in pEmp, dated on or after pData and with
        ' TipoOcorrencia other than 4, are read in date order. Each row falling on the next
        ' consecutive day pushes the result forward. Example: pData 10/03 with rows 10/03, 11/03
        ' and 13/03 gives 12/03; a first row of 12/03 leaves 10/03. Returns True with pDataRet
        ' set, or False for a non-date pData or on error.
        Dim rs As Recordset
        Dim vNumDias As Short

        vSql = ""
        On Error GoTo Erro_Function

		CR_fGetProxDiaUtil = False
		vNumDias = 0
		' A text that is not a date skips the query, leaves pDataRet untouched and returns False.
		If IsDate6(pData) Then
			pDataRet = pData
			
			vSql = "SELECT C.TipoOcorrencia, C.Dia "
			vSql = vSql & " FROM PESSOA_FIS_FUNC,RGL_HORARIO_CALENDARIO C,RGL_HORARIO H"
			vSql = vSql & " WHERE pffCodPessoa=" & pCodPessoa
			vSql = vSql & " AND pffCodHorario=H.CodHorario"
			vSql = vSql & " AND H.CodGrupo=C.CodGrupo"
			vSql = vSql & " AND C.CodEmpresa='" & Replace(pEmp, "'", "''") & "'"
			vSql = vSql & " AND C.CodEmpresa=H.CodEmpresa"
			' The date literal is formatted by CR_FormatData for the database type held in
			' mvarTipoBanco.
			vSql = vSql & " AND C.Dia >= " & CR77Lib.oLib.CR_FormatData(pData, mvarTipoBanco)
			vSql = vSql & " AND C.TipoOcorrencia <> 4"
			vSql = vSql & " ORDER BY Dia ASC"
			
            rs = CR77LibLogin.HSIS.BDConexao.Execute(vSql, , 0)


            If Not rs.EOF Then
                ' A zero day difference means the earliest row is pData itself; otherwise the
                ' start day is free and pDataRet stays pData.
                If DateDiff6("d", rs.Fields("Dia").Value, CDate(pData)) = 0 Then
                    Do While Not rs.EOF
                        ' The walk stops at the first gap. A second row for a day already counted
                        ' also differs from the advanced date, so it ends the walk too.
                        If DateDiff6("d", rs.Fields("Dia").Value, CDate(pData)) <> 0 Then
                            Exit Do
                        End If
                        vNumDias = vNumDias + 1
                        ' pData is ByVal, so advancing it only moves the local cursor; the
                        ' caller's argument is unchanged.
                        pData = DateAdd6("d", 1, CDate(pData))
                        rs.MoveNext()
                    Loop
                    If vNumDias Then
                        ' The count is added to the original start date held in pDataRet, not to
                        ' the advanced cursor.
                        pDataRet = DateAdd6("d", vNumDias, CDate(pDataRet))
                    End If
                End If
            End If
            CR_fGetProxDiaUtil = True
        End If

Fim_Function:
        If Not rs Is Nothing Then
            rs.Close()
        End If
		'UPGRADE_NOTE: O objeto rs não será destruído até que a coleta de lixo ocorra. Clique aqui para obter mais informações.
        rs = Nothing
        Exit Function

Erro_Function:
		' The error goes to CR_TrataErros with mode 0. pDataRet may already hold pData when this
		' runs.
		CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Próximo Dia Útil")

        CR_fGetProxDiaUtil = False
        Resume Fim_Function

    End Function
	'-----------------------------------------------------------------------
	Public Function CR_fGetProxMatricula(ByVal pCodEmp As String, _
                                        ByVal pFilial As Short, _
                                        ByVal pCodAgrup As String, _
                                        ByVal pCand As Short) As Integer
        '-----------------------------------------------------------------

        Dim vSql As String
        ' Returns one above the highest mteNroMatrExterno matching the filters, 1 when none
        ' matches and -1 on error. Flags on CR77Lib pick the filters. P_InsControleMatricula = 1
        ' limits the search to pCodEmp. P_InsNumMatr other than 1 limits it to pFilial, and
        ' otherwise to filial 0. P_InsMatriculaPorAgrupamento = 1 limits it to pCodAgrup. The
        ' candidate flag always applies. Nothing is reserved.
        Dim rs As Recordset

        vSql = ""
        On Error GoTo Erro_Function

        CR_fGetProxMatricula = -1

        ' For custom ID CST0007 the agrupamento is matched against the person type
        ' (tppCodEspAgrupMatr, reached through PESSOA_PESS and TIPO_PESSOA); otherwise it is
        ' matched against mteCodAgrupMatr on the matrícula row.
        If mvarCustomID = "CST0007" Then

            vSql = "SELECT Max(mteNroMatrExterno) as M FROM MATRICULA_EXTERNA, PESSOA_PESS, TIPO_PESSOA"

            If CR77Lib.P_InsControleMatricula = 1 Then
                ' The trailing AND, or the bare WHERE, lets the next condition follow either way.
                ' With the flag set and company 01 this gives "WHERE mteCodEmpresa='01' AND
                ' mteCodPessoa = pesCodPessoa".
                vSql = vSql & " WHERE mteCodEmpresa='" & Replace(pCodEmp, "'", "''") & "' AND"
            Else
                vSql = vSql & " WHERE"
            End If

            vSql = vSql & " mteCodPessoa = pesCodPessoa"
            vSql = vSql & " AND pesTipoPessoa = tppCodTipoPessoa"


            If CR77Lib.P_InsNumMatr <> 1 Then
                vSql = vSql & " AND mteNroFilialChave=" & pFilial
            Else
                vSql = vSql & " AND mteNroFilialChave=0"
            End If


            If CR77Lib.P_InsMatriculaPorAgrupamento = 1 Then
                vSql = vSql & " AND tppCodEspAgrupMatr='" & Replace(pCodAgrup, "'", "''") & "'"
            End If

            vSql = vSql & " AND mteCandidato=" & pCand

        Else

            vSql = "SELECT Max(mteNroMatrExterno) as M FROM MATRICULA_EXTERNA"

            If CR77Lib.P_InsControleMatricula = 1 Then
                vSql = vSql & " WHERE mteCodEmpresa='" & Replace(pCodEmp, "'", "''") & "' AND"
            Else
                vSql = vSql & " WHERE"
            End If

            ' Example with all flags 0, pFilial 3 and pCand 0: "... WHERE mteNroFilialChave=3 AND
            ' mteCandidato=0".
            If CR77Lib.P_InsNumMatr <> 1 Then
                vSql = vSql & " mteNroFilialChave=" & pFilial
            Else
                vSql = vSql & " mteNroFilialChave=0"
            End If


            If CR77Lib.P_InsMatriculaPorAgrupamento = 1 Then
                vSql = vSql & " AND mteCodAgrupMatr='" & Replace(pCodAgrup, "'", "''") & "'"
            End If

            vSql = vSql & " AND mteCandidato=" & pCand

        End If

        rs = CR77LibLogin.HSIS.BDConexao.Execute(vSql, , 0)
        If rs.EOF Then
            ' No matching matrícula, and likewise a NULL maximum, starts numbering at 1.
            CR_fGetProxMatricula = 1
        Else
            If IsDBNull(rs.Fields("M").Value) Then
                CR_fGetProxMatricula = 1
            Else
                CR_fGetProxMatricula = rs.Fields("M").Value + 1
            End If
        End If

Fim_Function:
        If Not rs Is Nothing Then
            rs.Close()
        End If
        'UPGRADE_NOTE: O objeto rs não será destruído até que a coleta de lixo ocorra. Clique aqui para obter mais informações.
        rs = Nothing
        Exit Function

Erro_Function:
        CR_fGetProxMatricula = -1
        CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Próxima Matrícula")
        Resume Fim_Function

    End Function
	'-----------------------------------------------------------------------
	Public Function CR_fGetRegEquip( _
                ByVal pCodEmpEquip As String, _
                ByVal pCodEquip As String, _
                ByRef pNroCA As String) As Boolean
		'-----------------------------------------------------------------
		Dim vSql As String
        ' Loads the equipment's eqiNroCA into pNroCA. It returns True whenever the query runs,
        ' even when no row matches, in which case pNroCA stays "". It returns False after an
        ' error, which is reported through CR_TrataErros.
        Dim rs As Recordset

        vSql = ""
        On Error GoTo Erro_Function
		
		CR_fGetRegEquip = false
		' Cleared up front so callers get "" both when nothing matches and when an error strikes
		' before the read.
		pNroCA = ""
		vSql = "SELECT * FROM EQUIPAMENTO "
		vSql = vSql & " WHERE eqiCodEmpresa = '" & Replace(pCodEmpEquip, "'", "''") & "'"
		vSql = vSql & " AND eqiCodEquipamento = '" & Replace(pCodEquip, "'", "''") & "'"
		
        rs = CR77LibLogin.HSIS.BDConexao.Execute(vSql, , 0)
        If Not rs.EOF Then
            pNroCA = Trim(rs.Fields("eqiNroCA").Value)
        End If

        CR_fGetRegEquip = true

Fim_Function:
        If Not rs Is Nothing Then
            rs.Close()
        End If
		'UPGRADE_NOTE: O objeto rs não será destruído até que a coleta de lixo ocorra. Clique aqui para obter mais informações.
        rs = Nothing
        Exit Function

Erro_Function:
        CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Busca Registro Equipamento")
		CR_fGetRegEquip = false
        Resume Fim_Function

    End Function
	'-----------------------------------------------------------------------
	Public Function CR_fGetRegFabrEquip( _
                ByVal pCodEmpEquip As String, _
                ByVal pCodFabr As String, _
                ByRef pNroCRF As String, _
                ByRef pValCRF As String, _
                ByRef pNroCRI As String, _
                ByRef pValCRI As String) As Boolean
		'-----------------------------------------------------------------
		Dim vSql As String
        ' Same pattern for a manufacturer: fills the CRF and CRI numbers and validity dates, and
        ' returns True even when no row matches, leaving all four outputs "".
        Dim rs As Recordset

        vSql = ""
        On Error GoTo Erro_Function
		
		CR_fGetRegFabrEquip = false
		pNroCRF = ""
		pValCRF = ""
		pNroCRI = ""
		pValCRI = ""
		vSql = "SELECT * FROM SAU_FABR_EQUIP "
		vSql = vSql & " WHERE feqCodEmpresa = '" & Replace(pCodEmpEquip, "'", "''") & "'"
		vSql = vSql & " AND feqCodFabricante = '" & Replace(pCodFabr, "'", "''") & "'"
		
        rs = CR77LibLogin.HSIS.BDConexao.Execute(vSql, , 0)
        If Not rs.EOF Then
            pNroCRF = Trim(rs.Fields("feqNroCRF").Value)
            If IsDBNull(rs.Fields("feqValidadeCRF").Value) Then
                ' A NULL validity date is returned as the fixed mask text "__/__/____" rather than
                ' as an empty string.
                pValCRF = "__/__/____"
            Else
                ' A non-null date is turned into text by implicit conversion, allowed because
                ' Option Strict is Off.
                pValCRF = rs.Fields("feqValidadeCRF").Value
            End If
            pNroCRI = Trim(rs.Fields("feqNroCRI").Value)
            If IsDBNull(rs.Fields("feqValidadeCRI").Value) Then
                pValCRI = "__/__/____"
            Else
                pValCRI = rs.Fields("feqValidadeCRI").Value
            End If
        End If

        CR_fGetRegFabrEquip = true

Fim_Function:
        If Not rs Is Nothing Then
            rs.Close()
        End If
		'UPGRADE_NOTE: O objeto rs não será destruído até que a coleta de lixo ocorra. Clique aqui para obter mais informações.
        rs = Nothing
        Exit Function

Erro_Function:
        CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Busca Registros Fabricante")
		CR_fGetRegFabrEquip = false
        Resume Fim_Function
    End Function

	Public Function CR_fGetRegistroANSFornecedor(ByVal pEmp As String,  _
                                            ByVal pCodFornec As String) As String
		'----------------------------------
		Dim vSql As String
        ' Returns the supplier's prsRegistroANS for the company, or "" when no row matches or any
        ' error occurs; no message is shown.
        Dim rs As Recordset

        vSql = ""
        On Error GoTo Erro_Function

		vSql = "SELECT prsRegistroANS" & _
				" FROM PRESTADOR_BENEFICIO "

		vSql = vSql & " WHERE prsCodEmpresa='" & Replace(pEmp, "'", "''") & "'"
		vSql = vSql & " AND prsCodPrestador='" & Replace(pCodFornec, "'", "''") & "'"

        rs = CR77LibLogin.HSIS.BDConexao.Execute(vSql, , 0)
		If  rs.EOF Then
			CR_fGetRegistroANSFornecedor = ""
		Else
			CR_fGetRegistroANSFornecedor = rs.Fields("prsRegistroANS").Value
		End If

Fim_Function:
        If Not rs Is Nothing Then
            rs.Close()
        End If
        'UPGRADE_NOTE: O objeto rs não será destruído até que a coleta de lixo ocorra. Clique aqui para obter mais informações.
        rs = Nothing
        Exit Function

Erro_Function:
        CR_fGetRegistroANSFornecedor = ""
        Resume Fim_Function

    End Function
    '------------------------------------------------------------
    Public Function CR_f77GetCnpjCpfFornecedor( _
                    ByVal pEmp As String, _
                    ByVal pCodFornec As String, _
                    ByRef pTpInscr As Short, _
                    ByRef pNrInscr As String) As Boolean
        '-----------------------------------
        Dim vSql As String
        ' On a match it returns True and fills the inscription. prsTipoEmpresa 1 gives type 1 with
        ' prsCGCCompleto, and any other value gives type 2 with prsCPFNumeroDigito. With no match
        ' or an error it returns False, with type 0 and an empty number.
        Dim rs As Recordset

        vSql = ""
        On Error GoTo Erro_Function

        pTpInscr = 0
        pNrInscr = ""

		vSql = "SELECT *" & _
				" FROM PRESTADOR_BENEFICIO "

		vSql = vSql & " WHERE prsCodEmpresa='" & Replace(pEmp, "'", "''") & "'"
		vSql = vSql & " AND prsCodPrestador='" & Replace(pCodFornec, "'", "''") & "'"

        rs = CR77LibLogin.HSIS.BDConexao.Execute(vSql, , 0)
        If rs.EOF Then
            CR_f77GetCnpjCpfFornecedor = False
        Else
            If rs.Fields("prsTipoEmpresa").Value = 1 Then
                pTpInscr = 1
                ' Concatenating with "" makes a NULL number come back as an empty string.
                pNrInscr = "" & rs.Fields("prsCGCCompleto").Value
            Else
                pTpInscr = 2
                pNrInscr = "" & rs.Fields("prsCPFNumeroDigito").Value
            End If
            CR_f77GetCnpjCpfFornecedor = True
        End If

Fim_Function:
        If Not rs Is Nothing Then
            rs.Close()
        End If
        'UPGRADE_NOTE: O objeto rs não será destruído até que a coleta de lixo ocorra. Clique aqui para obter mais informações.
        rs = Nothing
        Exit Function

Erro_Function:
        CR_f77GetCnpjCpfFornecedor = False
        Resume Fim_Function

    End Function
	'---------------------------------------------------------------------------------------
	Public Function CR_fGetRubNome(ByVal pEmp As String, ByVal pCodRub As Short) As String
		'-----------------------------------------------------------------------------
		Dim vSql As String
        ' Returns the rubrica's rubDenominacao for the company and numeric code, or "" when none
        ' matches or any error occurs.
        Dim rs As Recordset

        vSql = ""
        On Error GoTo Erro_Function

        vSql = "SELECT rubDenominacao FROM RUBRICA "
		vSql = vSql & " WHERE rubCodEmpresa='" & Replace(pEmp, "'", "''") & "'"
		vSql = vSql & " AND rubCodigoRubrica=" & pCodRub
		
        rs = CR77LibLogin.HSIS.BDConexao.Execute(vSql, , 0)
        If rs.EOF Then
            CR_fGetRubNome = ""
        Else
            CR_fGetRubNome = rs.Fields("rubDenominacao").Value
        End If

Fim_Function:
        If Not rs Is Nothing Then
            rs.Close()
        End If
        'UPGRADE_NOTE: O objeto rs não será destruído até que a coleta de lixo ocorra. Clique aqui para obter mais informações.
        rs = Nothing
        Exit Function

Erro_Function:
        CR_fGetRubNome = ""
        Resume Fim_Function

    End Function
	'-----------------------------------------------------------------------
	Public Function CR_fGetRubTipoNat( _
                ByVal pEmp As String, _
                ByVal pCodRub As Long, _
                ByVal pModo As Short) As String
		'-------------------------------------------------
		Dim vSql As String
        ' pModo picks the result: 0 returns rubTipo, 1 returns rubComposicao and 2 returns both
        ' joined, so rubTipo X with rubComposicao Y gives "XY". Any other pModo matches no Case,
        ' and the function keeps its default value. A missing rubrica or an error gives "".
        Dim rs As Recordset

        vSql = ""
        On Error GoTo Erro_Function

        vSql = "SELECT rubTipo, rubComposicao FROM RUBRICA "
		vSql = vSql & " WHERE rubCodEmpresa ='" & Replace(pEmp, "'", "''") & "'"
		vSql = vSql & " AND rubCodigoRubrica = " & pCodRub
		
        rs = CR77LibLogin.HSIS.BDConexao.Execute(vSql, , 0)
        If rs.EOF Then
            CR_fGetRubTipoNat = ""
        Else
            Select Case pModo
                Case 0
                    CR_fGetRubTipoNat = rs.Fields("rubTipo").Value
                Case 1
                    CR_fGetRubTipoNat = rs.Fields("rubComposicao").Value
                Case 2
                    CR_fGetRubTipoNat = rs.Fields("rubTipo").Value & rs.Fields("rubComposicao").Value
            End Select
        End If

Fim_Function:
        If Not rs Is Nothing Then
            rs.Close()
        End If
        'UPGRADE_NOTE: O objeto rs não será destruído até que a coleta de lixo ocorra. Clique aqui para obter mais informações.
        rs = Nothing
        vSql = ""
        Exit Function

Erro_Function:
        CR_fGetRubTipoNat = ""
        Resume Fim_Function

    End Function
	'-----------------------------------------------------------------------
	Public Function CR_fGetRubVincGeral(ByVal pEmp As String, ByVal pVinc As String) As Short
		'---------------------------------------------------------------------------------------------------
		Dim vSql As String
        ' Returns the code of the first rubrica of pEmp whose rubVinculacao equals pVinc. When
        ' none exists it shows message 251 with the vínculo text and returns -1; errors return -1
        ' without a message.
        Dim rs As Recordset

        vSql = ""
        On Error GoTo Erro_Function


		vSql = "SELECT rubCodigoRubrica FROM RUBRICA WHERE "
        vSql = vSql & " rubCodEmpresa ='" & Replace(pEmp, "'", "''") & "'"
		vSql = vSql & " AND rubVinculacao ='" & Replace(pVinc, "'", "''") & "'"
		
        rs = CR77LibLogin.HSIS.BDConexao.Execute(vSql, , 0)
        If rs.EOF Then
            GoTo Erro_NaoAchou
        End If
        CR_fGetRubVincGeral = rs.Fields("rubCodigoRubrica").Value

Fim_Function:
        If Not rs Is Nothing Then
            rs.Close()
        End If
        'UPGRADE_NOTE: O objeto rs não será destruído até que a coleta de lixo ocorra. Clique aqui para obter mais informações.
        rs = Nothing
        vSql = ""
        Exit Function

Erro_NaoAchou:
        CR77Lib.oErr.CR_Msg(251, 16, "Vínculo: " & pVinc)
        CR_fGetRubVincGeral = -1
        ' GoTo rather than Resume, because no error is active on this path and Resume is only
        ' valid inside an error handler.
        GoTo Fim_Function

Erro_Function:
        CR_fGetRubVincGeral = -1
        Resume Fim_Function

    End Function
	'-----------------------------------------------------------------------
	Public Function CR_fGetRubVinculo( _
            ByVal pVinc As String, _
            Optional ByVal pCdFol As String = "") As Short
		'-----------------------------------------------
		Dim vSql As String
		' Looks up a rubrica code by vínculo through EMPRESA_DESCRITOR, which maps mvarCodEmpresa
		' to the company whose rubricas are used. When pCdFol is given, the rubrica must also be
		' linked to that tipo de folha through TIPOFOLHA_RUBRICA. Both sides of the vínculo are
		' upper-cased, so the match ignores case. Returns -1 when nothing matches or on failure.
		Dim rs As Recordset
        On Error GoTo Erro_Function

        vSql = "SELECT rubCodigoRubrica "

        CR_fGetRubVinculo = -1
		
		If Trim(pCdFol) <> "" Then
			vSql = vSql & " FROM RUBRICA, TIPOFOLHA_RUBRICA, EMPRESA_DESCRITOR "
			vSql = vSql & " WHERE rubCodigoRubrica=ttrCodigoRubrica"
			vSql = vSql & " AND rubCodEmpresa = dcrCodEmpRubrica"
			vSql = vSql & " AND ttrCodEmpresa= dcrCodEmpTpFolha"
			' The $[ ] markers are left for CR_Traduz; only its output, CR_SQLGerado, is executed.
			vSql = vSql & " AND dcrCodEmpresa=$[" & mvarCodEmpresa & "]"
			vSql = vSql & " AND ttrTipoFolha=$[" & pCdFol & "]"
		Else
			vSql = vSql & " FROM RUBRICA,EMPRESA_DESCRITOR"
			vSql = vSql & " WHERE rubCodEmpresa = dcrCodEmpRubrica"
			vSql = vSql & " AND dcrCodEmpresa=$[" & mvarCodEmpresa & "]"
		End If
		
		vSql = vSql & " AND UPPER(rubVinculacao) =$[" & UCase(pVinc) & "]"
With CR77Lib.oSQL
        If .CR_Traduz(vSql) Then
            rs = CR77LibLogin.HSIS.BDConexao.Execute(.CR_SQLGerado, , 0)
        Else
            ' A failed translation is shown as error 1019 with CR_MsgErro. The jump to cleanup
            ' leaves rs Nothing and the result -1.
            Dim i As Short = CR77Lib.oErr.CR_ExibeErros(1019, .CR_MsgErro, 16, "Tradução Sql")
            GoTo Fim_Function
        End If
    End With
		
		' No matching row keeps the -1 set before the query.
		If Not rs.EOF Then
			CR_fGetRubVinculo = rs.Fields("rubCodigoRubrica").Value
		End If

Fim_Function:
		If Not(rs Is Nothing) Then
			rs.Close()
		End If
		'UPGRADE_NOTE: O objeto rs não será destruído até que a coleta de lixo ocorra. Clique aqui para obter mais informações.
		rs = Nothing
        Exit Function

Erro_Function:
        Dim j As Short = CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Busca Vínculo da Rubrica")
        CR_fGetRubVinculo = -1
        Resume Fim_Function
		
    End Function
	'-----------------------------------------------------------------------
	Public Function CR_fGetSexo(ByVal pCodPessoa As Long) As Short
		'-----------------------------------------------------------------------
        Dim vSql As String
        ' Returns pfiSexo as a Short for the person, or -1 when the person has no PESSOA_FISICA
        ' row or any error occurs.
        Dim rs As Recordset

        vSql = ""
        On Error GoTo Erro_Function


        vSql = "SELECT pfiSexo FROM PESSOA_FISICA WHERE pfiCodPessoa = " & pCodPessoa

        rs = CR77LibLogin.HSIS.BDConexao.Execute(vSql, , 0)
        If rs.EOF Then
            CR_fGetSexo = -1
        Else
            CR_fGetSexo = rs.Fields("pfiSexo").Value
        End If

Fim_Function:
        If Not rs Is Nothing Then
            rs.Close()
        End If
        'UPGRADE_NOTE: O objeto rs não será destruído até que a coleta de lixo ocorra. Clique aqui para obter mais informações.
        rs = Nothing
        Exit Function

Erro_Function:
        CR_fGetSexo = -1
        Resume Fim_Function
    End Function
End Class
