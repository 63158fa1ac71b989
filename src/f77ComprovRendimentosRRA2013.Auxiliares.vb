' Loads the per-dependent deduction for each of the twelve months from enabled fixed rubric 051
' rows, and separately walks every RUBRICA row only to count it. fCargaDedDep fills the form-level
' vtDedDep array using the period bounds dtInicio and DtFinal. It returns 0 when every month has a
' value, or -1 after a warning. Both routines close their recordset at the shared exit label and
' hand errors to CR_TrataErros, whose dialog answer chooses between retrying, skipping and
' leaving.
Partial Class f77ComprovRendimentosRRA2013
    Inherits VBLibrary.VB6Form

    Private Sub sOcupaTempo()

Dim Contador As Short
        Dim SQL As String
        Dim rsRubrica As ADODB.Recordset
        SQL = ""

        On Error GoTo TrataErro

        SQL = "SELECT * FROM RUBRICA"

        SQL = SQL & " ORDER BY rubCodigoRubrica"

        rsRubrica = CR77LibLogin.HSIS.BDConexao.Execute(SQL)

        While Not rsRubrica.EOF

            Contador = Contador + 1

            rsRubrica.MoveNext()

        End While

Exit_Renamed:

        If Not rsRubrica Is Nothing Then
            rsRubrica.Close()
        End If
        rsRubrica = Nothing

        Exit Sub

TrataErro:

        ' Contador is reused here to hold the dialog answer: Ignore resumes after the failing
        ' statement, and any other answer closes the recordset and leaves.
        Contador = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Rotina de Varredura")

        If Contador = System.Windows.Forms.DialogResult.Ignore Then
            Resume Next
        End If

        Resume Exit_Renamed

    End Sub

    Private Function fCargaDedDep() As Object

Dim Retorno As Short
        Dim SQL As String
        Dim iMes, iMesCarga As Short
        Dim rsDedDep As ADODB.Recordset
        SQL = ""

        On Error GoTo TrataErro

        ' Slots 1 to 12 hold one value per month, and zero marks a month not yet covered.
        ReDim vtDedDep(12)
        For iMes = 1 To 12

            vtDedDep(iMes) = 0

        Next
        '
        '  DEDUCAO PODE SER DOBRADA, DESDE QUE TENHA 3 MESES
        '  DE VIGENCIA, ENTAO VERIFICA VIGENCIAS ANTERIORES
        '
        SQL = "SELECT * FROM RUBRICA_FIXA WHERE rfxCodEmpresa='" & Replace(CR77Lib.P_EmpRubrica, "'", "''") & "'"

        SQL = SQL & " AND rfxCodigoRubrica=051"

        ' Only vigencies starting by DtFinal are read, newest first, so later periods claim their
        ' months before older ones.
        SQL = SQL & " AND rfxDtInicioVigencia<=" & CR77Lib.oLib.CR_FormatData(DtFinal, CR77LibLogin.HSIS.BDClasse)

        SQL = SQL & " AND rfxHabilitado='1'"

        SQL = SQL & " ORDER BY rfxDtInicioVigencia DESC"

        rsDedDep = CR77LibLogin.HSIS.BDConexao.Execute(SQL)

        '
        If Not rsDedDep.EOF Then

            Dim iMesIni As Short
            '
            While Not rsDedDep.EOF
                '
                If (VBLibrary.VB6Methods.Format6(rsDedDep.Fields("rfxDtInicioVigencia").Value, "yyyy/mm/dd") < VBLibrary.VB6Methods.Format6(dtInicio, "yyyy/mm/dd")) Then

                    iMesIni = 1

                Else

                    iMesIni = Month(rsDedDep.Fields("rfxDtInicioVigencia").Value)

                End If
                '
                For iMesCarga = 12 To iMesIni Step -1

                    ' Only empty months are filled: a row starting in March fills 3 to 12, and an
                    ' older row then fills only 1 and 2. Prefixing 0 turns a Null value into "0".
                    If vtDedDep(iMesCarga) = 0 Then

                        vtDedDep(iMesCarga) = CR77Lib.oLib.CR_fFormataValor(0 & rsDedDep.Fields("rfxValor").Value)

                    End If

                Next
                '
                rsDedDep.MoveNext()

            End While

        End If
        '
        fCargaDedDep = 0
        '
        For iMes = 1 To 12

            ' Any month still at zero triggers message 294 and a -1 result.
            If vtDedDep(iMes) = 0 Then

                Retorno = CR77Lib.oErr.CR_Msg(294, 64, "Crítica")

                fCargaDedDep = -1

                Exit For

            End If

        Next
        '
Exit_Renamed:

        If Not rsDedDep Is Nothing Then
            rsDedDep.Close()
        End If
        rsDedDep = Nothing

        Exit Function

TrataErro:

        Retorno = CR77Lib.oErr.CR_TrataErros(Err.Number, ErrorToString(), 0, "Carga Dedução por Dependente")

        ' Retry re-runs the failing statement, Ignore skips it, and any other answer returns -1.
        If Retorno = System.Windows.Forms.DialogResult.Retry Then

            Resume

        ElseIf Retorno = System.Windows.Forms.DialogResult.Ignore Then

            Resume Next

        End If

        fCargaDedDep = -1

        Resume Exit_Renamed

    End Function

End Class
