' Each function here looks up person-related data through the shared connection
' CR77LibLogin.HSIS.BDConexao. It builds a SQL string, runs it into an ADODB recordset, reads only
' the first row, and closes the recordset at label L0. In every function except the last, errors
' jump to L1, which usually reports the error through CR77Lib.oErr, sets a neutral result (empty
' string, zero or False) and resumes at L0 so that cleanup still runs. Results with several values
' come back through ByRef parameters, which most functions clear before querying. Text arguments
' have their single quotes doubled before being embedded, while numeric codes are concatenated
' directly.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports ADODB
Imports VBLibrary.VB6Methods
Imports System.Data.SqlTypes

Friend Partial Class o77CRLib

    ''' <summary>
    ''' Returns the person's pesUserID with a fixed mail domain appended. The domain is chosen by
    ''' company code: "003" gets the first suffix and any other code gets the second. For example,
    ''' ID "abc" with "003" gives "abc" plus the first suffix. Returns an empty string when no row
    ''' matches or when an error occurs.
    ''' </summary>
    Public Function CR_f77BuscaEmailBRASAFEN(ByVal CodPessoa As Integer, ByVal CodEmpresa As String) As String

        'FUNÇÃO PARA RETORNAR EMAIL DA PESSOA QUE DEVE SER ENVIADO

        Dim sComando As String = ""
        Dim oTabTrab As ADODB.Recordset

        ' If Execute fails, oTabTrab is still Nothing when L0 runs, so the Nothing test there
        ' skips Close.
        On Error GoTo L1

        sComando = "SELECT pesUserID FROM pessoa_pess WHERE pesCodPessoa = " & CodPessoa
        oTabTrab = CR77LibLogin.HSIS.BDConexao.Execute(sComando)

        If Not oTabTrab.EOF Then
            ' This is an exact string comparison, so "3" or "003 " falls through to the second
            ' domain.
            If CodEmpresa = "003" Then
                CR_f77BuscaEmailBRASAFEN = oTabTrab.Fields("pesUserId").Value & "@lawfirm.example"
            Else
                CR_f77BuscaEmailBRASAFEN = oTabTrab.Fields("pesUserId").Value & "@auditfirm.example"
            End If
        Else
            CR_f77BuscaEmailBRASAFEN = ""
        End If

        sComando = ""

L0:
        ' L0 is reached both by falling through after success and through Resume L0 after an
        ' error.
        If Not oTabTrab Is Nothing Then oTabTrab.Close()
        oTabTrab = Nothing
        Exit Function

L1:
        ' The return value of CR_TrataErros is ignored here; the result is forced to an empty
        ' string.
        CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Busca Email BRASAFEN")
        CR_f77BuscaEmailBRASAFEN = ""
        Resume L0

    End Function

    ''' <summary>
    ''' Returns pesEndEstado for the person, or an empty string when there is no row. The value is
    ''' assigned without the "" &amp; prefix that other functions use, so a Null column ends in the
    ''' L1 path and also yields "" after the error is reported.
    ''' </summary>
    Public Function CR_f77BuscaEstado(ByVal CodPessoa As Integer) As String

        'FUNÇÃO PARA RETORNAR ESTADO

        Dim sComando As String = ""
        Dim oTabTrab As ADODB.Recordset

        On Error GoTo L1

        sComando = "SELECT pesEndEstado FROM PESSOA_PESS WHERE pesCodPessoa = " & CodPessoa
        oTabTrab = CR77LibLogin.HSIS.BDConexao.Execute(sComando)

        If Not oTabTrab.EOF Then
            CR_f77BuscaEstado = oTabTrab.Fields("pesEndEstado").Value
        Else
            CR_f77BuscaEstado = ""
        End If

        sComando = ""

L0:
        If Not oTabTrab Is Nothing Then oTabTrab.Close()
        oTabTrab = Nothing
        Exit Function

L1:
        CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Busca Estado")
        CR_f77BuscaEstado = ""
        Resume L0

    End Function

    ''' <summary>
    ''' Fills the four ByRef CTPS outputs from PESSOA_FISICA after blanking them. The function
    ''' returns True whenever no error occurs, even when no row matches, so an empty pNroCTPS and
    ''' not the return value shows that nothing was found. It returns False only through L1.
    ''' </summary>
    Public Function CR_f77BuscaCTPS(ByVal CodPessoa As Integer, ByRef pNroCTPS As String, ByRef pSerieCTPS As String, ByRef pDataEmissao As String, ByRef pUfCTPS As String) As Boolean

        'FUNÇÃO PARA RETORNAR CTPS
        Dim sComando As String = ""
        Dim oTabTrab As ADODB.Recordset

        On Error GoTo L1

        pNroCTPS = ""
        pSerieCTPS = ""
        pDataEmissao = ""
        pUfCTPS = ""

        sComando = "SELECT pfiCTPSNumero, pfiCTPSSerie, pfiCTPSDtEmissao, pfiCTPSEstado"
        sComando = sComando & " FROM PESSOA_FISICA WHERE pfiCodPessoa = " & CodPessoa
        oTabTrab = CR77LibLogin.HSIS.BDConexao.Execute(sComando)

        If Not oTabTrab.EOF Then
            ' The "" & prefix turns a Null column into an empty string instead of raising an
            ' error.
            pNroCTPS = "" & oTabTrab.Fields("pfiCTPSNumero").Value
            pSerieCTPS = "" & oTabTrab.Fields("pfiCTPSSerie").Value
            ' The date column becomes text through concatenation, so its format follows the
            ' runtime's default date-to-string conversion.
            pDataEmissao = "" & oTabTrab.Fields("pfiCTPSDtEmissao").Value
            pUfCTPS = "" & oTabTrab.Fields("pfiCTPSEstado").Value
        End If

        CR_f77BuscaCTPS = True

L0:
        If Not oTabTrab Is Nothing Then oTabTrab.Close()
        oTabTrab = Nothing
        Exit Function

L1:
        CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Busca CTPS")
        CR_f77BuscaCTPS = False
        Resume L0

    End Function

    ''' <summary>
    ''' Joins PESSOA_FUNC to BANCO_AGENCIA on the payment bank code and returns the bank code. It
    ''' then splits the stored agency and account strings into a number and a check digit, using the
    ''' width that edit masks give for the digit part. With no matching row, all outputs stay empty
    ''' and the function still returns True. It returns False only when the error handler does not
    ''' resume.
    ''' </summary>
    Public Function CR_f77BuscaDadosBancarios(ByVal pCodPessoa As Integer, ByRef pCodBancoBacen As String, ByRef pAgenciaSemDigito As String, ByRef pDigitoAgencia As String, ByRef pContaSemDigito As String, ByRef pDigitoConta As String) As Boolean

        'FUNÇÃO PARA RETORNAR DADOS BANCÁRIOS DO FUNCIONÁRIO 

        On Error GoTo L1

        Dim oTabTrab As ADODB.Recordset
        Dim sComando As String
        Dim iTam As Short
        Dim sConteudo As String
        Dim iRetMasc As Short
        Dim sMascara As String
        Dim sFormato As String

        sComando = ""
        sMascara = ""
        sFormato = ""
        sComando = "SELECT "
        pCodBancoBacen = ""
        pAgenciaSemDigito = ""
        pDigitoAgencia = ""
        pContaSemDigito = ""
        pDigitoConta = ""
        sComando = sComando & "BANCO_AGENCIA.bcoCodBanco, BANCO_AGENCIA.bcoNroAgenciaDigito, PESSOA_FUNC.pfuCodBancoPgto, PESSOA_FUNC.pfuNroDigCCorrente"
        sComando = sComando & " FROM "
        sComando = sComando & "PESSOA_FUNC INNER JOIN BANCO_AGENCIA ON PESSOA_FUNC.pfuCodBancoPgto = BANCO_AGENCIA.bcoCodBancoAgencia"
        sComando = sComando & " WHERE "
        sComando = sComando & "PESSOA_FUNC.pfuCodPessoa = " & pCodPessoa
        oTabTrab = CR77LibLogin.HSIS.BDConexao.Execute(sComando)
        If Not oTabTrab.EOF Then
            pCodBancoBacen = "" & oTabTrab.Fields("bcoCodBanco").Value
            '---> Agencia

            sMascara = ""
            sFormato = ""
            ' The mask lookup is keyed by the first argument (2 for the agency here, 3 for the
            ' account below) and by the employee's payment bank code. When it returns 1, the same
            ' lookup is retried with the key "global".
            iRetMasc = CR77Lib.oModObj.CR_fGetMascEdicao(2, CStr(oTabTrab.Fields("pfucodbancopgto").Value), sMascara, sFormato)
            If iRetMasc = 1 Then
                iRetMasc = CR77Lib.oModObj.CR_fGetMascEdicao(2, "global", sMascara, sFormato)
            End If
            ' The check-digit width starts at 0, so an empty format or one without "-" leaves the
            ' whole value as the number and an empty digit.
            iTam = 0
            If sFormato <> "" Then
                If InStr(sFormato, "-") > 0 Then
                    ' The width is the length of the trimmed text after the first "-" in sFormato.
                    ' For example, "9999-9" gives iTam = 1, and "99999-99" gives 2.
                    iTam = Len6(Trim(Mid(sFormato, InStr(sFormato, "-") + 1, Len6(sFormato))))
                End If
            End If
            ' The first Len6 minus iTam characters are kept as the number and the last iTam as the
            ' digit. For example, "12345" with iTam 1 gives "1234" and "5". Right with width 0
            ' returns "".
            pAgenciaSemDigito = Mid(Trim(oTabTrab.Fields("bcoNroAgenciaDigito").Value), 1, Len6(Trim(oTabTrab.Fields("bcoNroAgenciaDigito").Value)) - iTam)
            pDigitoAgencia = Right(Trim(oTabTrab.Fields("bcoNroAgenciaDigito").Value), iTam)

            '---> Conta

            sMascara = ""
            sFormato = ""
            ' The same lookup-and-fallback sequence is repeated for the account mask, starting
            ' from cleared sMascara and sFormato so that no agency result carries over.
            iRetMasc = CR77Lib.oModObj.CR_fGetMascEdicao(3, CStr(oTabTrab.Fields("pfucodbancopgto").Value), sMascara, sFormato)
            If iRetMasc = 1 Then
                iRetMasc = CR77Lib.oModObj.CR_fGetMascEdicao(3, "global", sMascara, sFormato)
            End If
            iTam = 0
            If sFormato <> "" Then
                If InStr(sFormato, "-") > 0 Then
                    iTam = Len6(Trim(Mid(sFormato, InStr(sFormato, "-") + 1, Len6(sFormato))))
                End If
            End If
            ' The account value pfuNroDigCCorrente is split the same way. For example, "0012345X"
            ' with iTam 1 gives "0012345" and "X".
            pContaSemDigito = Mid(Trim(oTabTrab.Fields("pfuNroDigCCorrente").Value), 1, Len6(Trim(oTabTrab.Fields("pfuNroDigCCorrente").Value)) - iTam)
            pDigitoConta = Right(Trim(oTabTrab.Fields("pfuNroDigCCorrente").Value), iTam)
        End If
        CR_f77BuscaDadosBancarios = True

L0:
        If Not oTabTrab Is Nothing Then oTabTrab.Close()
        oTabTrab = Nothing

        Exit Function

L1:
        Dim iRetorno As Short
        ' The handler acts on the return value of CR_TrataErros. A value of 5 resumes at the
        ' statement after the failing one, so processing continues and the function can still
        ' return True. Any other value sets False and goes to cleanup.
        iRetorno = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "CR_f77BuscaDadosBancarios - Linha: " & Erl())
        If iRetorno = 5 Then
            Resume Next
        Else
            CR_f77BuscaDadosBancarios = False
            Resume L0
        End If

    End Function

    ''' <summary>
    ''' Returns pfiEstabilidadePCD as text, or an empty string when there is no row or an error
    ''' occurs. Errors here go to CR_ExibeErros with code 16 instead of CR_TrataErros.
    ''' </summary>
    Public Function CR_f77BuscaEstabilidadePCD(ByVal CodPessoa As Integer) As String

        'FUNÇÃO PARA RETORNAR ESTABILIDADE PCD
        Dim oTabTrab As ADODB.Recordset

        On Error GoTo L1

        Dim sComando As String = "SELECT pfiEstabilidadePCD FROM PESSOA_FISICA WHERE pfiCodPessoa = " & CodPessoa
        oTabTrab = CR77LibLogin.HSIS.BDConexao.Execute(sComando)


        If Not oTabTrab.EOF Then
            CR_f77BuscaEstabilidadePCD = "" & oTabTrab.Fields("pfiEstabilidadePCD").Value
        Else
            CR_f77BuscaEstabilidadePCD = ""
        End If

        sComando = ""

L0:
        If Not oTabTrab Is Nothing Then oTabTrab.Close()
        oTabTrab = Nothing

        Exit Function

L1:
        CR77Lib.oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Busca Estabilidade PCD", 0)
        CR_f77BuscaEstabilidadePCD = ""
        Resume L0

    End Function

    ''' <summary>
    ''' Finds a person by CPF across PESSOA_FISICA, PESSOA_PESS and MATRICULA_EXTERNA, excluding
    ''' registrations whose mteUltSituacao is '3' and candidates. All outputs are cleared first, and
    ''' True is returned only when a row matches. With several matching registrations, only the
    ''' first row returned is used, and the query sets no order.
    ''' </summary>
    Public Function CR_f77BuscaInfBasicas(ByVal pCPF As String, ByRef pCodPessoa As Integer, ByRef pCandidato As Short, ByRef pEmp As String, ByRef pNroFilial As Short, ByRef pTipoPessoa As String, ByRef pCodAgrupamento As String, ByRef pMatricula As Integer) As Boolean

        'BUSCA DADOS BASICOS PARA IDENTIFICAÇÃO
        Dim sComando As String = ""
        Dim oTabTrab As ADODB.Recordset

        On Error GoTo L1

        pEmp = ""
        pNroFilial = 0
        pTipoPessoa = ""
        pMatricula = 0
        pCodPessoa = 0
        pCandidato = 0
        pCodAgrupamento = ""
        CR_f77BuscaInfBasicas = False

        sComando = "SELECT mteCodEmpresa, mteNroFilial, mteNroMatrExterno, pestipopessoa, mteCodPessoa,mteCodAgrupMatr"
        sComando = sComando & " FROM PESSOA_FISICA, MATRICULA_EXTERNA, PESSOA_PESS"
        sComando = sComando & " WHERE mteCodPessoa = pesCodPessoa"
        sComando = sComando & " AND pesCodPessoa = pfiCodPessoa"
        ' The CPF is trimmed and quote-doubled, then compared for equality with
        ' pfiCPFNumeroDigito, so its formatting must match the stored value exactly.
        sComando = sComando & " AND pfiCPFNumeroDigito = '" & Replace(Trim(pCPF), "'", "''") & "'"
        sComando = sComando & " AND mteUltSituacao<>'3'"
        sComando = sComando & " AND mteCandidato=0"
        oTabTrab = CR77LibLogin.HSIS.BDConexao.Execute(sComando)
        If oTabTrab.EOF Then
            CR_f77BuscaInfBasicas = False
        Else
            CR_f77BuscaInfBasicas = True
            ' Fields are assigned without the "" & guard. A Null column jumps to L1, which returns
            ' False even though earlier outputs may already be filled.
            pEmp = oTabTrab.Fields("mteCodEmpresa").Value
            pNroFilial = oTabTrab.Fields("mteNroFilial").Value
            pTipoPessoa = oTabTrab.Fields("pesTipoPessoa").Value
            pMatricula = oTabTrab.Fields("mteNroMatrExterno").Value
            pCodPessoa = oTabTrab.Fields("mteCodPessoa").Value
            ' pCandidato is set to 0 because the query only admits rows with mteCandidato = 0.
            pCandidato = 0
            pCodAgrupamento = oTabTrab.Fields("mteCodAgrupMatr").Value
        End If


L0:
        If Not oTabTrab Is Nothing Then oTabTrab.Close()
        oTabTrab = Nothing
        Exit Function


L1:
        CR_f77BuscaInfBasicas = False
        CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Busca Identificação")
        Resume L0

    End Function

    ''' <summary>
    ''' Works like CR_f77BuscaInfBasicas but also joins PESSOA_FUNC and returns pfuCodLotacao
    ''' instead of the grouping code. A person without a PESSOA_FUNC row therefore gets no match and
    ''' the result False.
    ''' </summary>
    Public Function CR_f77BuscaInfViaCPF(ByVal pCPF As String, ByRef pCodPessoa As Integer, ByRef pEmp As String, ByRef pNroFilial As Short, ByRef pTipoPessoa As String, ByRef pCodLotacao As String, ByRef pMatricula As Integer) As Boolean

        'BUSCA DADOS DA PESSOA ATRAVES DO CPF
        Dim sComando As String = ""
        Dim oTabTrab As ADODB.Recordset

        On Error GoTo L1

        pEmp = ""
        pNroFilial = 0
        pTipoPessoa = ""
        pMatricula = 0
        pCodPessoa = 0
        pCodLotacao = ""
        CR_f77BuscaInfViaCPF = False

        sComando = "SELECT mteCodEmpresa, mteNroFilial, mteNroMatrExterno, pestipopessoa, mteCodPessoa,pfuCodLotacao"
        sComando = sComando & " FROM PESSOA_FISICA, MATRICULA_EXTERNA, PESSOA_PESS, PESSOA_FUNC"
        sComando = sComando & " WHERE mteCodPessoa = pesCodPessoa"
        sComando = sComando & " AND pesCodPessoa = pfiCodPessoa"
        sComando = sComando & " AND pesCodPessoa = pfuCodPessoa"
        sComando = sComando & " AND pfiCPFNumeroDigito = '" & Replace(Trim(pCPF), "'", "''") & "'"
        sComando = sComando & " AND mteUltSituacao <> '3'"
        sComando = sComando & " AND mteCandidato = 0"
        oTabTrab = CR77LibLogin.HSIS.BDConexao.Execute(sComando)
        If oTabTrab.EOF Then
            CR_f77BuscaInfViaCPF = False
        Else
            CR_f77BuscaInfViaCPF = True
            pEmp = oTabTrab.Fields("mteCodEmpresa").Value
            pNroFilial = oTabTrab.Fields("mteNroFilial").Value
            pTipoPessoa = oTabTrab.Fields("pesTipoPessoa").Value
            pMatricula = oTabTrab.Fields("mteNroMatrExterno").Value
            pCodPessoa = oTabTrab.Fields("mteCodPessoa").Value
            pCodLotacao = oTabTrab.Fields("pfuCodLotacao").Value
        End If

L0:
        If Not oTabTrab Is Nothing Then
            oTabTrab.Close()
        End If
        oTabTrab = Nothing
        Exit Function

L1:
        CR_f77BuscaInfViaCPF = False
        CR77Lib.oErr.CR_TrataErros(Err.Number, Err.Description, 0, "Busca Inf. Via CPF")
        Resume L0

    End Function

    ''' <summary>
    ''' Returns smrCodMedico for the company and branch, or 0 when there is no row or an error
    ''' occurs. Only the first row is read.
    ''' </summary>
    Public Function CR_f77BuscaMedicoResp(ByVal pCodEmpresa As String, ByVal pNroFilial As Short) As Integer

        'FUNÇÃO PARA BUSCAR MEDICO RESPONSÁVEL
        Dim sComando As String = ""
        Dim oTabTrab As Recordset

        On Error GoTo L1

        CR_f77BuscaMedicoResp = 0
        sComando = "SELECT * FROM SAU_MEDICO_RESP"
        sComando = sComando & " WHERE "
        sComando = sComando & " smrCodEmpresa ='" & Replace(pCodEmpresa, "'", "''") & "'"
        sComando = sComando & " AND smrNroFilial = " & pNroFilial

        oTabTrab = CR77LibLogin.HSIS.BDConexao.Execute(sComando)

        If Not oTabTrab.EOF Then
            ' The "0" & prefix builds a string before the Integer conversion. For example, 123
            ' becomes "0123" and then 123, while Null becomes "0" and then 0.
            CR_f77BuscaMedicoResp = 0 & oTabTrab.Fields("smrCodMedico").Value
        End If

L0:
        If Not oTabTrab Is Nothing Then
            oTabTrab.Close()
        End If
        oTabTrab = Nothing
        Exit Function

L1:
        CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Busca MedicoResp")
        CR_f77BuscaMedicoResp = 0
        Resume L0

    End Function

    ''' <summary>
    ''' Picks the responsible-type-2 record for the company and branch whose scrDataInicio is on or
    ''' before pDataRef, newest first. The first row is therefore the latest start not after the
    ''' reference date. For example, with starts in January and June and a reference date in March,
    ''' the January record is chosen. The outputs are not cleared, so they keep the caller's values
    ''' when the function returns False.
    ''' </summary>
    Public Function CR_f77BuscaMedicoRespMonitBio(ByVal pCodEmpresa As String, ByVal pNroFilial As Short, ByVal pDataRef As String, ByRef pCodMedico As Integer, ByRef pCodNIS As String) As Boolean

        'FUNÇÃO PARA BUSCAR MEDICO RESPONSÁVEL PELO MONITORAMENTO BIOLÓGICO
        Dim sComando As String = ""
        Dim oTabTrab As Recordset

        On Error GoTo L1

        CR_f77BuscaMedicoRespMonitBio = False
        sComando = "SELECT * FROM SAU_PERFIL_PROF_RESP"
        sComando = sComando & " WHERE "
        sComando = sComando & " scrCodEmpresa ='" & Replace(pCodEmpresa, "'", "''") & "'"
        sComando = sComando & " AND scrTipoResponsavel = 2"
        sComando = sComando & " AND scrNroFilial = " & pNroFilial
        ' The date literal comes entirely from CR_FormatData, given pDataRef and mvarTipoBanco,
        ' and no quotes are added here.
        sComando = sComando & " AND scrDataInicio <= " & CR77Lib.oLib.CR_FormatData(pDataRef, mvarTipoBanco)
        sComando = sComando & " ORDER BY scrDataInicio DESC"

        oTabTrab = CR77LibLogin.HSIS.BDConexao.Execute(sComando)

        If Not oTabTrab.EOF Then
            ' "0" & gives 0 for a Null doctor code, and "" & gives an empty NIT.
            pCodMedico = 0 & oTabTrab.Fields("scrCodMedico").Value
            pCodNIS = "" & oTabTrab.Fields("scrNIT").Value
            CR_f77BuscaMedicoRespMonitBio = True
        End If

L0:
        If Not oTabTrab Is Nothing Then
            oTabTrab.Close()
        End If
        oTabTrab = Nothing
        Exit Function

L1:
        CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString, 0, "Busca RespMonit")
        CR_f77BuscaMedicoRespMonitBio = False
        Resume L0

    End Function

    ''' <summary>
    ''' Returns the group code linked to a cargo through GSE_CARGO_VINC. pTpRet = 1 gives the
    ''' trimmed CodGSE alone. Any other value gives "(GHE: code-name)", for example "(GHE:
    ''' 01-Ruído)". Errors return an empty string and are not reported.
    ''' </summary>
    Public Function CR_f77BuscaNomeGSECargo(ByVal pEmpCargo As String, ByVal pCodcargo As String, ByVal pTpRet As Short) As String

        'FUNÇÃO PARA RETORNAR NOME DO GHE DO CARGO
        Dim oTabTrab As ADODB.Recordset
        Dim sComando As String

        On Error GoTo L1

        sComando = "SELECT GSE_CARGO.CodGSE, GSE_CARGO.Denominacao FROM GSE_CARGO, GSE_CARGO_VINC "
        CR_f77BuscaNomeGSECargo = ""
        sComando = sComando & " WHERE GSE_CARGO.CodEmpresa = '" & Replace(pEmpCargo, "'", "''") & "' "
        sComando = sComando & " AND GSE_CARGO.CodEmpresa = GSE_CARGO_VINC.CodEmpresa"
        sComando = sComando & " AND GSE_CARGO.CodGSE = GSE_CARGO_VINC.CodGSE"
        sComando = sComando & " AND GSE_CARGO_VINC.CodCargo = '" & Replace(pCodcargo, "'", "''") & "'"

        oTabTrab = CR77LibLogin.HSIS.BDConexao.Execute(sComando)
        If Not oTabTrab.EOF Then
            If pTpRet = 1 Then
                CR_f77BuscaNomeGSECargo = Trim(oTabTrab.Fields("CodGSE").Value) & ""
            Else
                CR_f77BuscaNomeGSECargo = "(GHE: " & Trim(oTabTrab.Fields("CodGSE").Value) & "-" & Trim(oTabTrab.Fields("Denominacao").Value) & ")"
            End If
        End If

L0:
        If Not oTabTrab Is Nothing Then
            oTabTrab.Close()
        End If
        oTabTrab = Nothing
        Exit Function

L1:
        ' This handler calls no error reporter, so failures here are silent to the user.
        CR_f77BuscaNomeGSECargo = ""
        Resume L0

    End Function

    ''' <summary>
    ''' Same lookup and output formats as CR_f77BuscaNomeGSECargo, but keyed by lotação through
    ''' GSE_LOTACAO_VINC.
    ''' </summary>
    Public Function CR_f77BuscaNomeGSELotacao(ByVal pEmpLotac As String, ByVal pCodLotac As String, ByVal pTpRet As Short) As String

        'FUNÇÃO PARA RETORNAR NOME DA GHE DA LOTACAO
        Dim oTabTrab As ADODB.Recordset
        Dim sComando As String

        On Error GoTo L1

        sComando = "SELECT GSE_LOTACAO.CodGSE, GSE_LOTACAO.Denominacao FROM GSE_LOTACAO, GSE_LOTACAO_VINC "
        CR_f77BuscaNomeGSELotacao = ""
        sComando = sComando & " WHERE GSE_LOTACAO.CodEmpresa = '" & Replace(pEmpLotac, "'", "''") & "' "
        sComando = sComando & " AND GSE_LOTACAO.CodEmpresa = GSE_LOTACAO_VINC.CodEmpresa"
        sComando = sComando & " AND GSE_LOTACAO.CodGSE = GSE_LOTACAO_VINC.CodGSE"
        sComando = sComando & " AND GSE_LOTACAO_VINC.CodLotacao = '" & Replace(pCodLotac, "'", "''") & "'"

        oTabTrab = CR77LibLogin.HSIS.BDConexao.Execute(sComando)
        If Not oTabTrab.EOF Then
            If pTpRet = 1 Then
                CR_f77BuscaNomeGSELotacao = Trim(oTabTrab.Fields("CodGSE").Value) & ""
            Else
                CR_f77BuscaNomeGSELotacao = "(GHE: " & Trim(oTabTrab.Fields("CodGSE").Value) & "-" & Trim(oTabTrab.Fields("Denominacao").Value) & ")"
            End If
        End If

L0:
        If Not oTabTrab Is Nothing Then
            oTabTrab.Close()
        End If
        oTabTrab = Nothing
        Exit Function

L1:
        CR_f77BuscaNomeGSELotacao = ""
        Resume L0

    End Function

    ''' <summary>
    ''' Matches both lotação and cargo through GHE_LOTACAO_CARGO, linking its CodGHE to
    ''' GSE_LOTACAO.CodGSE. It uses the same pTpRet formats, and errors silently yield an empty
    ''' string.
    ''' </summary>
    Public Function CR_f77BuscaNomeLotacaoGHE(ByVal pEmpLotac As String, ByVal pCodLotac As String, ByVal pEmpCargo As String, ByVal pCodCargo As String, ByVal pTpRet As Short) As String

        'FUNÇÃO PARA RETORNAR NOME DO GHE DA LOTAÇÃO E CARGO
        Dim oTabTrab As ADODB.Recordset
        Dim sComando As String

        On Error GoTo L1

        sComando = "SELECT GSE_LOTACAO.CodGSE, GSE_LOTACAO.Denominacao FROM GSE_LOTACAO, GHE_LOTACAO_CARGO "
        CR_f77BuscaNomeLotacaoGHE = ""
        sComando = sComando & " WHERE GSE_LOTACAO.CodEmpresa = '" & Replace(pEmpLotac, "'", "''") & "' "
        sComando = sComando & " AND GSE_LOTACAO.CodEmpresa = GHE_LOTACAO_CARGO.CodEmpLotacao"
        sComando = sComando & " AND GSE_LOTACAO.CodGSE = GHE_LOTACAO_CARGO.CodGHE"
        sComando = sComando & " AND GHE_LOTACAO_CARGO.CodLotacao = '" & Replace(pCodLotac, "'", "''") & "'"
        sComando = sComando & " AND GHE_LOTACAO_CARGO.CodEmpCargo = '" & Replace(pEmpCargo, "'", "''") & "'"
        sComando = sComando & " AND GHE_LOTACAO_CARGO.CodCargo = '" & Replace(pCodCargo, "'", "''") & "'"

        oTabTrab = CR77LibLogin.HSIS.BDConexao.Execute(sComando)
        If Not oTabTrab.EOF Then
            If pTpRet = 1 Then
                CR_f77BuscaNomeLotacaoGHE = Trim(oTabTrab.Fields("CodGSE").Value) & ""
            Else
                CR_f77BuscaNomeLotacaoGHE = "(GHE: " & Trim(oTabTrab.Fields("CodGSE").Value) & "-" & Trim(oTabTrab.Fields("Denominacao").Value) & ")"
            End If
        End If

L0:
        If Not oTabTrab Is Nothing Then
            oTabTrab.Close()
        End If
        oTabTrab = Nothing
        Exit Function

L1:
        CR_f77BuscaNomeLotacaoGHE = ""
        Resume L0

    End Function

    ''' <summary>
    ''' Reads Nome and Email from SIS_USUARIO for the uppercased user code. All errors are skipped
    ''' by Resume Next rather than handled at a label. It returns True only when a row exists and no
    ''' error has been raised before the return value is set.
    ''' </summary>
    Public Function CR_f77BuscaNomeUsr(ByVal pUsrID As String, ByRef pNomeUsr As String, ByRef pEmailUsr As String) As Boolean

        ' PEGA NOME E EMAIL DO USUARIO
        Dim sComando As String = ""
        Dim oTabTrab As ADODB.Recordset

        On Error Resume Next

        CR_f77BuscaNomeUsr = False
        pNomeUsr = ""
        pEmailUsr = ""
        sComando = "SELECT * FROM SIS_USUARIO WHERE "
        ' The ID is uppercased before quote doubling, so the match relies on Codigo being stored
        ' in upper case.
        sComando = sComando & "Codigo = '" & Replace(UCase(pUsrID), "'", "''") & "'"
        oTabTrab = CR77LibLogin.HSIS.BDConexao.Execute(sComando)
        If Not oTabTrab.EOF Then
            pNomeUsr = "" & oTabTrab.Fields("Nome").Value
            pEmailUsr = "" & oTabTrab.Fields("Email").Value
            ' Err.Number is not reset during the function, so a failure anywhere earlier, such as
            ' in Execute or while reading the fields, leaves the result False.
            CR_f77BuscaNomeUsr = (Err.Number = 0)
        End If

        ' Under Resume Next, any error raised while closing is ignored, and the function ends with
        ' whatever result was set above.
        If Not oTabTrab Is Nothing Then oTabTrab.Close()
        oTabTrab.Close()
        oTabTrab = Nothing

    End Function


End Class
