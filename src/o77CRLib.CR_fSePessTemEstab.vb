' Works out whether a person holds job stability on the date pData and returns a numeric code for
' the kind found, with pDenom carrying a description for some kinds. Three table lookups run for
' every caller: union office, safety committee membership and leave history. Each one overwrites
' the code when its end date is still after pData. HSIS.CustomID then picks extra rules: one
' customer runs four parameter-driven checks in a fixed chain, another runs a disability check,
' and all others stop there. The chain emulates subroutine calls with a stack of return ids, and
' any runtime error returns -1 after reporting through oErr.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VBLibrary.VB6Methods
Imports VBLibrary.VB6VariantMethods
Partial Friend Class o77CRLib

    ''' <summary>
    ''' Possible results are 0 when nothing matches, 1 to 3 from the table checks, 4 to 10 from the
    ''' chained checks, 11 from the disability check and -1 on error. Later matches overwrite
    ''' earlier codes. pDenom is cleared first, and only the leave and disability checks fill it.
    ''' </summary>
    Public Function CR_fSePessTemEstab(ByVal pCodPessoa As Integer, ByVal pData As String, ByRef pDenom As String) As Short

        ' Holds the return ids for the GoTo-based subroutines. L13 pops one to choose which
        ' mapping block, L1 to L4, to resume at.
        Dim oPilhaRetorno As New Stack(Of Integer)
        Dim sTexto As String = ""
        Dim iRetorno As Short
        Dim RTabela As ADODB.Recordset

        Dim sDtLimite As String = ""
        Dim sParam As String = ""
        Dim iRetPG55 As Short

        Dim iCodCampoUsuaEstabil As Short
        Dim iCodCampoUsuaLiberEstab As Short
        Dim sDtFimEstabil As String = ""
        Dim sLiberEstab As String = ""

        Dim iPG65 As Integer
        Dim iPG66 As Integer
        Dim iPG67 As Integer
        Dim iPG68 As Integer
        Dim iPG69 As Integer
        Dim iPG70 As Integer
        ' Holds the outcome of the most recent chained block: 0 for no stability, 1 when the first
        ' tier is met, 2 when the second tier is met too. Each block resets it to 0 on entry.
        Dim iTemEstabil As Short

        Dim sDtNasc As String = ""
        Dim sDtAdmissao As String = ""
        Dim sDtRetorno As String = ""
        Dim sDtLimiteEstabil As String = ""

        Dim sDtUlDiaFeriasAjudante As String = ""
        Dim iCodCampoUsuaTermino As Short

        Dim sDtTerminoFicha As String = ""

        ' Every error, including a failed query or a bad value handed to CDate, lands at L8.
        On Error GoTo L8

        pDenom = ""
        iRetorno = 0

        ' iRetorno was just set to 0, so this block always runs, and it leaves RTabela open for
        ' the Close call before the next query.
        If iRetorno = 0 Then
            sTexto = "SELECT * FROM DIR_SINDICAL  WHERE disCodPessoa = " & pCodPessoa
            ' The newest end date comes first, so only the first row is examined.
            sTexto = sTexto & " ORDER BY disDtFimEstabilidade DESC "
            RTabela = HSIS.BDConexao.Execute(sTexto)
            If Not RTabela.EOF Then
                ' DateDiff6 gives pData minus the end date in days, so a negative result means the
                ' period has not ended yet. For example, an end date 10 days after pData gives -10
                ' and code 1.
                If DateDiff6("d", RTabela.Fields("disDtFimEstabilidade").Value, pData) < 0 Then
                    iRetorno = 1
                End If
            End If
        End If

        sTexto = "SELECT cipCodPessoa, cipDataFimEstabilidade "
        sTexto = sTexto & " FROM SAU_CIPA_MEMBRO WHERE cipCodPessoa = " & pCodPessoa
        sTexto = sTexto & " ORDER BY cipDataFimEstabilidade DESC "
        ' The previous recordset is closed before reassigning; the same pattern repeats for each
        ' query.
        RTabela.Close()
        RTabela = Nothing
        RTabela = HSIS.BDConexao.Execute(sTexto)
        If Not RTabela.EOF Then
            ' A null end date means no stability from this source. Code 2 replaces a 1 from the
            ' union check.
            If IsDBNull(RTabela.Fields("cipDataFimEstabilidade").Value) = False Then
                If DateDiff6("d", RTabela.Fields("cipDataFimEstabilidade").Value, pData) < 0 Then
                    iRetorno = 2
                End If
            End If
        End If

        sTexto = "SELECT * FROM HIST_AFASTAMENTO "
        sTexto = sTexto & " WHERE hafCodPessoa = " & pCodPessoa
        sTexto = sTexto & " ORDER BY hafDataInicioAfast DESC "

        RTabela.Close()
        RTabela = Nothing
        RTabela = HSIS.BDConexao.Execute(sTexto)
        If Not RTabela.EOF Then
            ' Rows run from the newest leave start backwards. The first row that qualifies sets
            ' code 3 and the leave type text, then the loop stops; rows that fail are skipped.
            Do While Not RTabela.EOF
                If IsDBNull(RTabela.Fields("hafDataFimEstabil").Value) = False Then
                    If DateDiff6("d", RTabela.Fields("hafDataFimEstabil").Value, pData) < 0 Then

                        iRetorno = 3
                        pDenom = oModObj.CR_fGetTipoAfastDenominacao(RTabela.Fields("hafTipoAfastamento").Value)
                        Exit Do
                    End If

                Else
                    ' Without a stability end date, the return date is tested instead. A leave
                    ' with neither date counts as still open and qualifies at once.
                    If IsDBNull(RTabela.Fields("hafDataRetorno").Value) = False Then
                        If DateDiff6("d", RTabela.Fields("hafDataRetorno").Value, pData) < 0 Then
                            iRetorno = 3
                            pDenom = oModObj.CR_fGetTipoAfastDenominacao(RTabela.Fields("hafTipoAfastamento").Value)
                            Exit Do
                        End If
                    Else
                        iRetorno = 3
                        pDenom = oModObj.CR_fGetTipoAfastDenominacao(RTabela.Fields("hafTipoAfastamento").Value)
                        Exit Do
                    End If
                End If

                RTabela.MoveNext()

            Loop

        End If


        ' CST0080 falls through to the chained checks and CST0097 jumps to the disability check.
        ' Any other id returns what the table checks found.
        Select Case HSIS.CustomID

            Case "CST0080"

            Case "CST0097"
                GoTo L5

            Case Else
                GoTo L6

        End Select

        ' Calls the block at L9; id 1 makes L13 resume at L1.
        oPilhaRetorno.Push(1)
        GoTo L9

L1:
        ' Maps the L9 outcome: tier 1 gives 4 and tier 2 gives 5. An outcome of 0 leaves the
        ' previous code untouched.
        Select Case iTemEstabil
            Case 1
                iRetorno = 4
            Case 2
                iRetorno = 5
        End Select

        ' Each step pushes the next id before jumping, so the blocks run in the order L9, L10,
        ' L11, L12 and the last match wins.
        oPilhaRetorno.Push(2)
        GoTo L10

L2:
        Select Case iTemEstabil
            Case 1
                iRetorno = 6
            Case 2
                iRetorno = 7
        End Select

        oPilhaRetorno.Push(3)
        GoTo L11

L3:
        Select Case iTemEstabil
            Case 1
                iRetorno = 8
            Case 2
                iRetorno = 9
        End Select

        oPilhaRetorno.Push(4)
        GoTo L12

L4:
        ' The L12 block can only reach tier 1, so 10 is the only code it can produce.
        Select Case iTemEstabil
            Case 1
                iRetorno = 10
        End Select

        ' After the chain, CST0080 skips the disability check and returns.
        GoTo L6

L5:

        ' Runs only if nothing earlier matched, so code 11 never overwrites another code.
        If iRetorno = 0 Then
            sTexto = "SELECT pfiEstabilidadePCD FROM PESSOA_FISICA WHERE pfiCodPessoa = " & pCodPessoa
            If Not RTabela Is Nothing Then RTabela.Close()
            RTabela = Nothing
            RTabela = HSIS.BDConexao.Execute(sTexto)
            If Not RTabela.EOF Then
                ' Both dates are turned into yyyymmdd text, so plain string comparison orders them
                ' by calendar date. Only a pData strictly before the stored date qualifies.
                If Format6(pData, "yyyymmdd") < Format6(RTabela.Fields("pfiEstabilidadePCD").Value, "yyyymmdd") Then
                    iRetorno = 11
                    pDenom = "Estabilidade - PCD"
                End If
            End If
        End If

L6:
        CR_fSePessTemEstab = iRetorno
L7:
        ' This is the shared exit for both the normal and error paths, and it closes whichever
        ' recordset is still open.
        If Not RTabela Is Nothing Then RTabela.Close()
        RTabela = Nothing

        sTexto = ""

        Exit Function

' Reports the error, forces -1 and resumes at L7 so that the recordset is still released.
L8:
        oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Verifica Estabilidade")
        CR_fSePessTemEstab = -1
        Resume L7
L9:

        ' This block yields codes 4 and 5, using user fields plus age and service thresholds read
        ' from parameters.
        iTemEstabil = 0

        sParam = ""
        ' Global parameters 55 and 56 (scope 0, no company) give the user field codes holding the
        ' stability end date and a release flag. A missing or non-numeric value shows a message
        ' and ends the block with no stability.
        iRetPG55 = oFAD.CR_fGetParamGEF(0, "", 0, 55, sParam)
        If Len6(Trim(sParam)) = 0 Or IsNumeric6((Trim(sParam))) = False Then
            iRetPG55 = oErr.CR_ExibeErros(24, "", 64, "Comando: EstAposentadoria (Falta Parâmetro Global 55 ou Inválido)", 1)
            GoTo L13
        End If
        iCodCampoUsuaEstabil = Val(Trim(sParam))

        sParam = ""
        iRetPG55 = oFAD.CR_fGetParamGEF(0, "", 0, 56, sParam)
        If Len6(Trim(sParam)) = 0 Or IsNumeric6((Trim(sParam))) = False Then
            iRetPG55 = oErr.CR_ExibeErros(24, "", 64, "Comando: EstAposentadoria (Falta Parâmetro Global 56 ou Inválido)", 1)
            GoTo L13
        End If
        iCodCampoUsuaLiberEstab = Val(Trim(sParam))


        sDtFimEstabil = ""
        sLiberEstab = ""

        CR_fGetCampoUsuario(pCodPessoa, iCodCampoUsuaEstabil, sDtFimEstabil)
        CR_fGetCampoUsuario(pCodPessoa, iCodCampoUsuaLiberEstab, sLiberEstab)

        ' There is no stability without a valid end date, or when the release field holds S in
        ' either case.
        If IsDate6((sDtFimEstabil)) = False Then GoTo L13
        If UCase(sLiberEstab) = "S" Then GoTo L13

        ' Company parameters are read with scope 1 and HSIS.CodEmpresa. Any missing or non-numeric
        ' value shows a message and ends the block.
        iRetPG55 = oFAD.CR_fGetParamGEF(1, HSIS.CodEmpresa, 0, 65, sParam)
        If Len6(Trim(sParam)) = 0 Or IsNumeric6((Trim(sParam))) = False Then
            iRetPG55 = oErr.CR_ExibeErros(24, "", 64, "Com.:EstAposentadoria (PG 65)", 1)
            GoTo L13
        End If
        iPG65 = Val(Trim(sParam))

        iRetPG55 = oFAD.CR_fGetParamGEF(1, HSIS.CodEmpresa, 0, 66, sParam)
        If Len6(Trim(sParam)) = 0 Or IsNumeric6((Trim(sParam))) = False Then
            iRetPG55 = oErr.CR_ExibeErros(24, "", 64, "Com.:EstAposentadoria (PG 66)", 1)
            GoTo L13
        End If
        iPG66 = Val(Trim(sParam))

        iRetPG55 = oFAD.CR_fGetParamGEF(1, HSIS.CodEmpresa, 0, 67, sParam)
        If Len6(Trim(sParam)) = 0 Or IsNumeric6((Trim(sParam))) = False Then
            iRetPG55 = oErr.CR_ExibeErros(24, "", 64, "Com.:EstAposentadoria (PG 67)", 1)
            GoTo L13
        End If
        iPG67 = Val(Trim(sParam))

        iRetPG55 = oFAD.CR_fGetParamGEF(1, HSIS.CodEmpresa, 0, 68, sParam)
        If Len6(Trim(sParam)) = 0 Or IsNumeric6((Trim(sParam))) = False Then
            iRetPG55 = oErr.CR_ExibeErros(24, "", 64, "Com.:EstAposentadoria (PG 68)", 1)
            GoTo L13
        End If
        iPG68 = Val(Trim(sParam))

        iRetPG55 = oFAD.CR_fGetParamGEF(1, HSIS.CodEmpresa, 0, 69, sParam)
        If Len6(Trim(sParam)) = 0 Or IsNumeric6((Trim(sParam))) = False Then
            iRetPG55 = oErr.CR_ExibeErros(24, "", 64, "Com.:EstAposentadoria (PG 69)", 1)
            GoTo L13
        End If
        iPG69 = Val(Trim(sParam))

        iRetPG55 = oFAD.CR_fGetParamGEF(1, HSIS.CodEmpresa, 0, 70, sParam)
        If Len6(Trim(sParam)) = 0 Or IsNumeric6((Trim(sParam))) = False Then
            iRetPG55 = oErr.CR_ExibeErros(24, "", 64, "Com.:EstAposentadoria (PG 70)", 1)
            GoTo L13
        End If
        iPG70 = Val(Trim(sParam))

        sDtLimite = pData

        sDtNasc = oModObj.CR_fGetDtNascim(pCodPessoa)

        If IsDate6((sDtNasc)) = False Then GoTo L13

        sDtAdmissao = oModObj.CR_fGetDtAdm(pCodPessoa)

        If IsDate6((sDtAdmissao)) = False Then GoTo L13

        ' Tier 1 needs all four tests to pass. The birth date plus iPG67 years and the admission
        ' date plus iPG66 months must both fall on or before pData. pData must be on or before the
        ' end date, and the end date no more than iPG66 months after pData. With iPG66 = 12, an
        ' end date 14 months after pData fails the last test.
        If DateDiff6("d", DateAdd6("yyyy", iPG67, CDate(sDtNasc)), CDate(sDtLimite)) < 0 Then GoTo L13
        If DateDiff6("d", DateAdd6("m", iPG66, CDate(sDtAdmissao)), CDate(sDtLimite)) < 0 Then GoTo L13
        If DateDiff6("d", CDate(sDtLimite), CDate(sDtFimEstabil)) < 0 Then GoTo L13
        If DateDiff6("d", DateAdd6("m", iPG66, CDate(sDtLimite)), CDate(sDtFimEstabil)) > 0 Then GoTo L13

        ' Tier 1 is met here. The tests that follow use iPG70 years and iPG69 months, and failing
        ' any of them leaves this value at 1.
        iTemEstabil = 1

        'SE A PESSOA TIVER ESTABILIDADE ANTIGA DEVE ADICIONAR MAIS 12 MESES
        If DateDiff6("d", DateAdd6("yyyy", iPG70, CDate(sDtNasc)), CDate(sDtLimite)) < 0 Then GoTo L13
        If DateDiff6("d", DateAdd6("m", iPG69, CDate(sDtAdmissao)), CDate(sDtLimite)) < 0 Then GoTo L13
        If DateDiff6("d", CDate(sDtLimite), CDate(sDtFimEstabil)) < 0 Then GoTo L13
        If DateDiff6("d", DateAdd6("m", iPG69, CDate(sDtLimite)), CDate(sDtFimEstabil)) > 0 Then GoTo L13

        iTemEstabil = 2
        GoTo L13

L10:

        ' This block yields codes 6 and 7. Company parameter 71 must be a date, and it is the base
        ' for day offsets from 72 (tier 1) and 74 (tier 2), with month spans from 73 and 75.
        iTemEstabil = 0
        sParam = ""
        iRetPG55 = oFAD.CR_fGetParamGEF(1, HSIS.CodEmpresa, 0, 71, sParam)
        If Len6(Trim(sParam)) = 0 Or IsDate6((Trim(sParam))) = False Then
            iRetPG55 = oErr.CR_ExibeErros(24, "", 64, "Com.:EstAposentadoria (PG 71)", 1)
            GoTo L13
        End If
        sDtRetorno = Format6(Trim(sParam), "dd/mm/yyyy")

        iRetPG55 = oFAD.CR_fGetParamGEF(1, HSIS.CodEmpresa, 0, 72, sParam)
        If Len6(Trim(sParam)) = 0 Or IsNumeric6((Trim(sParam))) = False Then
            iRetPG55 = oErr.CR_ExibeErros(24, "", 64, "Com.:EstAposentadoria (PG 72)", 1)
            GoTo L13
        End If
        iPG65 = Val(Trim(sParam))
        iRetPG55 = oFAD.CR_fGetParamGEF(1, HSIS.CodEmpresa, 0, 73, sParam)
        If Len6(Trim(sParam)) = 0 Or IsNumeric6((Trim(sParam))) = False Then
            iRetPG55 = oErr.CR_ExibeErros(24, "", 64, "Com.:EstAposentadoria (PG 73)", 1)
            GoTo L13
        End If
        iPG66 = Val(Trim(sParam))

        iRetPG55 = oFAD.CR_fGetParamGEF(1, HSIS.CodEmpresa, 0, 74, sParam)
        If Len6(Trim(sParam)) = 0 Or IsNumeric6((Trim(sParam))) = False Then
            iRetPG55 = oErr.CR_ExibeErros(24, "", 64, "Com.:EstAposentadoria (PG 74)", 1)
            GoTo L13
        End If
        iPG68 = Val(Trim(sParam))

        iRetPG55 = oFAD.CR_fGetParamGEF(1, HSIS.CodEmpresa, 0, 75, sParam)
        If Len6(Trim(sParam)) = 0 Or IsNumeric6((Trim(sParam))) = False Then
            iRetPG55 = oErr.CR_ExibeErros(24, "", 64, "Com.:EstAposentadoria (PG 75)", 1)
            GoTo L13
        End If
        iPG69 = Val(Trim(sParam))


        sDtLimite = pData

        sDtAdmissao = oModObj.CR_fGetDtAdm(pCodPessoa)

        If IsDate6((sDtAdmissao)) = False Then GoTo L13

        ' Tier 1 needs three tests to pass. Admission plus iPG66 months must fall on or before
        ' pData, and pData no later than the base date plus iPG65 days. The base date must also be
        ' no more than iPG66 months after pData. With iPG65 = 30, a pData 31 days after the base
        ' date fails.
        sDtLimiteEstabil = CStr(DateAdd6("d", iPG65, CDate(sDtRetorno)))

        If DateDiff6("d", DateAdd6("m", iPG66, CDate(sDtAdmissao)), CDate(sDtLimite)) < 0 Then GoTo L13
        If DateDiff6("d", CDate(sDtLimite), CDate(sDtLimiteEstabil)) < 0 Then GoTo L13
        If DateDiff6("d", DateAdd6("m", iPG66, CDate(sDtLimite)), CDate(sDtRetorno)) > 0 Then GoTo L13

        iTemEstabil = 1

        ' Tier 2 recomputes the limit with iPG68 days and tests with iPG69 months. Any failure
        ' leaves tier 1 in place.
        sDtLimiteEstabil = CStr(DateAdd6("d", iPG68, CDate(sDtRetorno)))

        If DateDiff6("d", DateAdd6("m", iPG69, CDate(sDtAdmissao)), CDate(sDtLimite)) < 0 Then GoTo L13
        If DateDiff6("d", CDate(sDtLimite), CDate(sDtLimiteEstabil)) < 0 Then GoTo L13
        If DateDiff6("d", DateAdd6("m", iPG69, CDate(sDtLimite)), CDate(sDtRetorno)) > 0 Then GoTo L13

        iTemEstabil = 2

        GoTo L13

L11:

        ' This block yields codes 8 and 9 and runs the same tests as L10, using parameters 76 to
        ' 79. Its base date is the last vacation day returned by CR_f77DtUldDiaGozoFerias. Without
        ' a valid date, there is no stability.
        iTemEstabil = 0
        iRetPG55 = oFAD.CR_fGetParamGEF(1, HSIS.CodEmpresa, 0, 76, sParam)
        If Len6(Trim(sParam)) = 0 Or IsNumeric6((Trim(sParam))) = False Then
            iRetPG55 = oErr.CR_ExibeErros(24, "", 64, "Com.:EstRetornoFerias (PG 76)", 1)
            GoTo L13
        End If
        iPG65 = Val(Trim(sParam))


        iRetPG55 = oFAD.CR_fGetParamGEF(1, HSIS.CodEmpresa, 0, 77, sParam)
        If Len6(Trim(sParam)) = 0 Or IsNumeric6((Trim(sParam))) = False Then
            iRetPG55 = oErr.CR_ExibeErros(24, "", 64, "Com.:EstRetornoFerias (PG 77)", 1)
            GoTo L13
        End If
        iPG66 = Val(Trim(sParam))

        iRetPG55 = oFAD.CR_fGetParamGEF(1, HSIS.CodEmpresa, 0, 78, sParam)
        If Len6(Trim(sParam)) = 0 Or IsNumeric6((Trim(sParam))) = False Then
            iRetPG55 = oErr.CR_ExibeErros(24, "", 64, "Com.:EstRetornoFerias (PG 78)", 1)
            GoTo L13
        End If
        iPG68 = Val(Trim(sParam))

        iRetPG55 = oFAD.CR_fGetParamGEF(1, HSIS.CodEmpresa, 0, 79, sParam)
        If Len6(Trim(sParam)) = 0 Or IsNumeric6((Trim(sParam))) = False Then
            iRetPG55 = oErr.CR_ExibeErros(24, "", 64, "Com.:EstRetornoFerias (PG 79)", 1)
            GoTo L13
        End If
        iPG69 = Val(Trim(sParam))


        sDtLimite = pData

        sDtAdmissao = oModObj.CR_fGetDtAdm(pCodPessoa)

        If IsDate6((sDtAdmissao)) = False Then GoTo L13

        sDtUlDiaFeriasAjudante = oModObj.CR_f77DtUldDiaGozoFerias(pCodPessoa)

        If IsDate6((sDtUlDiaFeriasAjudante)) = False Then GoTo L13

        sDtLimiteEstabil = CStr(DateAdd6("d", iPG65, CDate(sDtUlDiaFeriasAjudante)))

        If DateDiff6("d", DateAdd6("m", iPG66, CDate(sDtAdmissao)), CDate(sDtLimite)) < 0 Then GoTo L13
        If DateDiff6("d", CDate(sDtLimite), CDate(sDtLimiteEstabil)) < 0 Then GoTo L13
        If DateDiff6("d", DateAdd6("m", iPG66, CDate(sDtLimite)), CDate(sDtUlDiaFeriasAjudante)) > 0 Then GoTo L13

        iTemEstabil = 1

        sDtLimiteEstabil = CStr(DateAdd6("d", iPG68, CDate(sDtUlDiaFeriasAjudante)))

        If DateDiff6("d", DateAdd6("m", iPG69, CDate(sDtAdmissao)), CDate(sDtLimite)) < 0 Then GoTo L13
        If DateDiff6("d", CDate(sDtLimite), CDate(sDtLimiteEstabil)) < 0 Then GoTo L13
        If DateDiff6("d", DateAdd6("m", iPG69, CDate(sDtLimite)), CDate(sDtUlDiaFeriasAjudante)) > 0 Then GoTo L13


        iTemEstabil = 2

        GoTo L13

L12:

        ' This block yields code 10. Global parameter 57 names the user field holding a
        ' termination date, which serves as the base. Company parameters 80 (days) and 81 (months)
        ' define a single tier.
        iTemEstabil = 0
        sParam = ""
        iRetPG55 = oFAD.CR_fGetParamGEF(0, "", 0, 57, sParam)
        If Len6(Trim(sParam)) = 0 Or IsNumeric6((Trim(sParam))) = False Then
            iRetPG55 = oErr.CR_ExibeErros(24, "", 64, "Comando: EstLicCasamentoa (Falta Parâmetro Global 57 ou Inválido)", 1)
            GoTo L13
        End If

        iCodCampoUsuaTermino = Val(Trim(sParam))

        sDtTerminoFicha = ""
        CR_fGetCampoUsuario(pCodPessoa, iCodCampoUsuaTermino, sDtTerminoFicha)
        If IsDate6((sDtTerminoFicha)) = False Then GoTo L13

        iRetPG55 = oFAD.CR_fGetParamGEF(1, HSIS.CodEmpresa, 0, 80, sParam)
        If Len6(Trim(sParam)) = 0 Or IsNumeric6((Trim(sParam))) = False Then
            iRetPG55 = oErr.CR_ExibeErros(24, "", 64, "Com.:EstRetornoFerias (PG 80)", 1)
            GoTo L13
        End If
        iPG65 = Val(Trim(sParam))

        iRetPG55 = oFAD.CR_fGetParamGEF(1, HSIS.CodEmpresa, 0, 81, sParam)
        If Len6(Trim(sParam)) = 0 Or IsNumeric6((Trim(sParam))) = False Then
            iRetPG55 = oErr.CR_ExibeErros(24, "", 64, "Com.:EstRetornoFerias (PG 81)", 1)
            GoTo L13
        End If
        iPG66 = Val(Trim(sParam))

        sDtLimite = pData
        sDtAdmissao = oModObj.CR_fGetDtAdm(pCodPessoa)

        If IsDate6((sDtAdmissao)) = False Then GoTo L13

        sDtLimiteEstabil = CStr(DateAdd6("d", iPG65, CDate(sDtTerminoFicha)))

        ' These are the same three tests as tier 1 of L10, measured from the termination date.
        If DateDiff6("d", DateAdd6("m", iPG66, CDate(sDtAdmissao)), CDate(sDtLimite)) < 0 Then GoTo L13
        If DateDiff6("d", CDate(sDtLimite), CDate(sDtLimiteEstabil)) < 0 Then GoTo L13
        If DateDiff6("d", DateAdd6("m", iPG66, CDate(sDtLimite)), CDate(sDtTerminoFicha)) > 0 Then GoTo L13

        iTemEstabil = 1

L13:

        ' The pop returns control to the mapping step after the block that just ended. An empty
        ' stack raises error 3, which the handler turns into -1.
        If oPilhaRetorno.Count = 0 Then
            Err.Raise(3)
        End If

        Select Case oPilhaRetorno.Pop()
            Case 1
                GoTo L1
            Case 2
                GoTo L2
            Case 3
                GoTo L3
            Case 4
                GoTo L4
        End Select

    End Function

End Class
