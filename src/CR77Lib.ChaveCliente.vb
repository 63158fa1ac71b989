Imports ADODB
Imports CRSql80
Imports VBLibrary

Partial Module CR77Lib

  ''' <summary>
  ''' Each character of the lowercased input is looked up in a fixed substitution table and the
  ''' mapped character is appended; any character not in the table (including "p", "w" and uppercase
  ''' letters, once lowercased) is copied through unchanged. For example "r5x" becomes "bog" and
  ''' "#$" becomes " /". No mapping produces "w", so that letter can only appear in the output if it
  ''' was already in the input.
  ''' </summary>
  Public Function fDecriptografar(ByVal plString As String) As String
    Dim lsDecriptado As String
    Dim liCount1 As Integer
    Dim lsAux As String

    fDecriptografar = ""
    lsDecriptado = ""
    For liCount1 = 1 To Len6(plString)
      lsAux = Mid(LCase(plString), liCount1, 1)
      Select Case lsAux
        Case "q" : lsDecriptado = lsDecriptado & "a"
        Case "r" : lsDecriptado = lsDecriptado & "b"
        Case "s" : lsDecriptado = lsDecriptado & "c"
        Case "t" : lsDecriptado = lsDecriptado & "d"
        Case "u" : lsDecriptado = lsDecriptado & "e"
        Case "v" : lsDecriptado = lsDecriptado & "f"
        Case "x" : lsDecriptado = lsDecriptado & "g"
        Case "y" : lsDecriptado = lsDecriptado & "h"
        Case "z" : lsDecriptado = lsDecriptado & "i"
        Case "0" : lsDecriptado = lsDecriptado & "j"
        Case "1" : lsDecriptado = lsDecriptado & "k"
        Case "2" : lsDecriptado = lsDecriptado & "l"
        Case "3" : lsDecriptado = lsDecriptado & "m"
        Case "4" : lsDecriptado = lsDecriptado & "n"
        Case "5" : lsDecriptado = lsDecriptado & "o"
        Case "6" : lsDecriptado = lsDecriptado & "p"
        Case "7" : lsDecriptado = lsDecriptado & "q"
        Case "8" : lsDecriptado = lsDecriptado & "r"
        Case "9" : lsDecriptado = lsDecriptado & "s"
        Case "@" : lsDecriptado = lsDecriptado & "t"
        Case "a" : lsDecriptado = lsDecriptado & "u"
        Case "b" : lsDecriptado = lsDecriptado & "v"
        Case "c" : lsDecriptado = lsDecriptado & "x"
        Case "d" : lsDecriptado = lsDecriptado & "y"
        Case "e" : lsDecriptado = lsDecriptado & "z"
        Case "f" : lsDecriptado = lsDecriptado & "0"
        Case "g" : lsDecriptado = lsDecriptado & "1"
        Case "h" : lsDecriptado = lsDecriptado & "2"
        Case "i" : lsDecriptado = lsDecriptado & "3"
        Case "j" : lsDecriptado = lsDecriptado & "4"
        Case "k" : lsDecriptado = lsDecriptado & "5"
        Case "l" : lsDecriptado = lsDecriptado & "6"
        Case "m" : lsDecriptado = lsDecriptado & "7"
        Case "n" : lsDecriptado = lsDecriptado & "8"
        Case "o" : lsDecriptado = lsDecriptado & "9"
        Case "#" : lsDecriptado = lsDecriptado & " "
        Case "$" : lsDecriptado = lsDecriptado & "/"
        Case "?" : lsDecriptado = lsDecriptado & ":"
        Case "!" : lsDecriptado = lsDecriptado & "."
        Case Else : lsDecriptado = lsDecriptado & Mid(LCase(plString), liCount1, 1)
      End Select
    Next
    fDecriptografar = lsDecriptado

  End Function

  ''' <summary>
  ''' For a type 1 (CNPJ) inscription, only the legal natures listed below keep the full number.
  ''' Every other nature returns only the first 8 characters, the root shared with the head office:
  ''' "12345678000199" becomes "12345678". Any other inscription type is returned unchanged.
  ''' </summary>
  Public Function ESO_NrInsc_NatJur(ByVal tpInscricao As Short, ByVal natJur As Short, ByVal NrInEmpresa As String) As String

    If tpInscricao = 1 Then 'CNPJ
      Select Case natJur
        Case 1015, 1040, 1074, 1104, 1139, 1163, 1198, 1252, 1287, 1317, 1341
          '1015 - EMPRESA PÚBLICA
          '1040 - SOCIEDADE DE ECONOMIA MISTA
          '1074 - COOPERATIVAS
          '1104 - FUNDAÇÂO PÚBLICA DIREITO ADMINISTRATIVO
          '1139 - ORGÂO ESTADUAL COM IDENTIFICAÇÂO ESPECIAL
          '1163 - ORGÂO MUN C/IDENTIFICAÇÂO ESPECIAL
          '1198 - COMISSÃO POLINACIONAL POR
          '1252 - FUNDO PRIVADO
          '1287 - ÓRGÃO PÚBLICO AUTÔNOMO COM IDENTIFICAÇÃO POR
          '1317 - SERVIÇO SOCIAL AUTÔNOMO
          '1341 - CONDOMINIO EM EDIFICIO
          'Para os eventos S-1000, S-1005, S-1010:
          '- O identificador da empresa empregadora (ideEmpregador) criado no sistema do eSocial não será alterado para as empresas com natureza jurídica acima, utilizará 14 dígitos. Para as demais naturezas jurídicas é atribuída a matriz (0001-XX).
          ESO_NrInsc_NatJur = NrInEmpresa
        Case Else
          ESO_NrInsc_NatJur = Left(NrInEmpresa, 8)
      End Select


    Else

      ESO_NrInsc_NatJur = NrInEmpresa

    End If

  End Function

  ''' <summary>
  ''' Runs only outside the IDE and only when the licence version gate passes. For each EMPRESA row
  ''' whose decoded key says it is not yet marked, it fetches the newest key generated for that
  ''' licence number and company name from the remote licence database and writes it back to EMPRESA
  ''' when it differs. Whatever the path, control ends at PROC_CLOSE, which calls
  ''' fVerificaChaveCripto. The only exceptions are the two paths that call ApplicationExit6 and
  ''' End.
  ''' </summary>
  Public Function fBuscaChaveClienteNaMitadex()

    'Essa rotina será processada em TODAS AS APLICAÇÕES da Mitadex!

    Dim oURL_Check As New CR_URLCheck.NS_CR_URLCheck.CR_URLCheck
10005:
    Dim cnt2 As New ADODB.Connection
10010:
    Dim cmmd As New ADODB.Command
10015:
    Dim rst2 As New ADODB.Recordset
10020:
10025:
    Dim rstSIS_LIC_CONT As ADODB.Recordset
    Dim lsSQL As String = ""
10035:
    Dim lsStrConn As String = ""
    Dim lsSQL2 As String = ""
10045:
    Dim lsChvAtuNaLicenca As String = ""
10050:
    Dim liCountHost As Integer, liI As Integer
    Dim lbNaoAtingIntBD As Boolean

    Dim lsIPServerCRLIC As String = ""
    Dim lsPortaServerCRLIC As String = ""
    Dim lsPassServerCRLIC As String = ""

10065:
    On Error GoTo PROC_ERR
    ' The version check on the next lines reads gVersaoLicenca, which is used right after this
    ' call.
    VersaoAtualModulos()
    If Not InIDE() Then
      ' Both parts must pass: the first three characters as a number and then the last four
      ' characters as a number.
      If Val(Left(gVersaoLicenca, 3)) >= 777 Then
        If Val(Right(gVersaoLicenca, 4)) >= 34 Then

          ' Without the empChave column, no key can be read or updated, so the application is shut
          ' down instead of continuing.
          If Not oModObj.CR_fGetExisteTabela("EMPRESA", "empChave") Then
            MsgBox6("Por favor, execute o serviço de atualização número 807!", 16, "Crítica")
            ApplicationExit6()
            End
          End If

          'agora verifica a chave do cliente para obter as informações / atualizar dados!
          If oModObj.CR_fGetParamGlobal(84) = "" Or oModObj.CR_fGetParamGlobal(84) = HSIS.NroEstacao & "-" & HSIS.NomeEstacao Then

            lsSQL = ""
            lsSQL = lsSQL & "SELECT * FROM EMPRESA "
            With HSIS
              rstSIS_LIC_CONT = .BDConexao.Execute(lsSQL, , 0)
            End With

            If Not rstSIS_LIC_CONT.EOF Then

              ' DateDiff of zero or less means today is on or before the fixed cutoff date, which
              ' selects the first server. Any later day selects the second server.
              If DateDiff6("d", CDate6(Format6("02/02/2020", "dd/mm/yyyy")), Today) <= 0 Then
                lsIPServerCRLIC = "203.0.113.10"
                lsPortaServerCRLIC = "49201"
                lsPassServerCRLIC = "<SENHA_SERVIDOR_LICENCAS_1>"
              Else
                lsIPServerCRLIC = "203.0.113.11"
                lsPortaServerCRLIC = "49201"
                lsPassServerCRLIC = "<SENHA_SERVIDOR_LICENCAS_2>"
              End If

10195:
              ' The remote database is reached through the ODBC provider, with the server written
              ' as "host,port". The string is built once and reused for every EMPRESA row.
              lsStrConn = "PROVIDER = MSDASQL;" & _
                  "driver={SQL Server};" & _
                  "database=CRLIC-PRD;" & _
                  "server=" & lsIPServerCRLIC & "," & lsPortaServerCRLIC & ";" & _
                  "uid=CRLIC;" & _
                  "pwd=" & lsPassServerCRLIC & ";"

10200:
              ' Each EMPRESA row is handled on its own. A row that needs no lookup still reaches
              ' MoveNext at the end of the loop.
              While Not rstSIS_LIC_CONT.EOF

                lsChvAtuNaLicenca = ""
                ' Prefixing the field with an empty string turns a null empChave into empty text
                ' before it is decoded.
                lsChvAtuNaLicenca = "" & rstSIS_LIC_CONT.Fields("empChave").Value
                lsChvAtuNaLicenca = fDecriptografar(lsChvAtuNaLicenca)

                ' The first three decoded characters give a count n. Mid takes n+42 characters
                ' from position 4, so Right reads position n+45. For "010…", that is position 55.
                ' The remote lookup is skipped only when that character is "1". If the key is
                ' shorter, the last character of the key is tested instead.
                If Right(Mid(lsChvAtuNaLicenca, 4, Val(Left(lsChvAtuNaLicenca, 3)) + 42), 1) <> "1" Then 'pra saber se já EXISTE URL BASE

                  lbNaoAtingIntBD = False

                  ' The loop runs once. A failed host check leaves lbNaoAtingIntBD True. The code
                  ' then shows a message, leaves the While loop and falls through to PROC_CLOSE.
                  For liCountHost = 1 To 1
10235:
                    If Not oURL_Check.ICR_URLCheck_ConnectionToHost(lsIPServerCRLIC) Then 'garante que eu tenho uma porta de comunicação WAN liberada!
                      'Só Vai processar a busca de chave na CR LIC se estiver conexão com o BD
10240:
                      lbNaoAtingIntBD = True
                    Else
                      lbNaoAtingIntBD = False
                      Exit For
                    End If
                  Next

                  If lbNaoAtingIntBD Then
                    MsgBox6("Não foi Possível Estabelecer a Conexão com o Serviço de Licenças (HOST SERVER), Contate o Suporte Mitadex!", 16)
                    Exit While
                  End If

                  Dim liTamStr As Integer = 0
                  ' This length is taken from the same trimmed, quote-stripped, accent-free name
                  ' used in the WHERE clause. The remote name therefore only has to start with the
                  ' local one: a local "ABC LTDA" also matches a remote "ABC LTDA ME".
                  liTamStr = Len6(oLib.CR_fEliminaAcentos(Trim(Replace(rstSIS_LIC_CONT.Fields("empRazaoSocial").Value, "'", "")) & ""))

                  lsSQL = ""
                  lsSQL = lsSQL & "SELECT "
                  lsSQL = lsSQL & " TOP 1 "
                  lsSQL = lsSQL & "SIS_LIC_CONT.*, SIS_LIC_CONT_CHAVE.slcDataGeracao, SIS_LIC_CONT_CHAVE.slcHoraGeracao, "
                  lsSQL = lsSQL & "SIS_LIC_CONT_CHAVE.slcChave FROM SIS_LIC_CONT SIS_LIC_CONT "
                  ' With the LEFT JOIN, a licence that has no generated key still returns a row.
                  lsSQL = lsSQL & "LEFT JOIN SIS_LIC_CONT_CHAVE SIS_LIC_CONT_CHAVE ON SIS_LIC_CONT.slcCNPJ = SIS_LIC_CONT_CHAVE.slcCNPJ "
                  lsSQL = lsSQL & "WHERE SIS_LIC_CONT.slcNroLicenca = '" & Replace(Trim(rstSIS_LIC_CONT.Fields("empNroLicenca").Value), "'", "''") & "' "
                  lsSQL = lsSQL & "AND SUBSTRING(SIS_LIC_CONT.slcRazaoSocial, 1, " & liTamStr & ") = '" & oLib.CR_fEliminaAcentos(Trim(Replace(rstSIS_LIC_CONT.Fields("empRazaoSocial").Value, "'", ""))) & "' "
                  ' Sorting by generation date and time descending with TOP 1 picks the most
                  ' recently generated key.
                  lsSQL = lsSQL & "ORDER BY SIS_LIC_CONT_CHAVE.slcDataGeracao DESC, SIS_LIC_CONT_CHAVE.slcHoraGeracao DESC "

                  ' A new connection and command are created on every row. They are closed and
                  ' released before the next row, while rst2 is reused after being closed.
                  cnt2 = New Connection
                  cmmd = New Command

                  cnt2.ConnectionString = lsStrConn
                  cnt2.Open()
                  cmmd.ActiveConnection = cnt2
                  cmmd.CommandText = lsSQL
                  cmmd.CommandType = CommandTypeEnum.adCmdText

                  rst2.CursorType = CursorTypeEnum.adOpenDynamic
                  rst2.CursorLocation = CursorLocationEnum.adUseClient
                  rst2.LockType = LockTypeEnum.adLockOptimistic

                  rst2.Open(cmmd)

                  ' If no remote licence matches, the application ends, so later rows and
                  ' PROC_CLOSE are never reached.
                  If rst2.EOF Then
                    MsgBox6("Não foi possível buscar a chave remota para a licença " & rstSIS_LIC_CONT.Fields("empNroLicenca").Value & " - " & rstSIS_LIC_CONT.Fields("empRazaoSocial").Value & ", Contate o Suporte Mitadex!", MsgBoxStyle.Information)
                    ApplicationExit6()
                    End
                  End If

                  If Not rst2.EOF Then 'AQUI NÃO TEM MAIS QUE TESTAR A CHAVE ATUAL TIRADO PELA INTERFACE, SENÃO DRIVE A ENTENDER SE A CHAVE É O BD GRAVA AUDITANDO, CRITICA MENTIROSA!
                    If oModObj.CR_fGetExisteTabela("EMPRESA", "empChave") Then
                      ' Both sides are trimmed before comparing, so differences in padding alone
                      ' do not cause an update.
                      If Trim("" & rstSIS_LIC_CONT.Fields("empChave").Value) <> Trim("" & rst2.Fields("slcChave").Value) Then

                        'Tem chave nova e a chave da empresa no sistema é diferente da chave que auto atualiza! Atualizo.
                        lsSQL = ""
                        lsSQL = lsSQL & "UPDATE EMPRESA "
                        lsSQL = lsSQL & " SET empChave = '" & Replace(Trim("" & rst2.Fields("slcChave").Value), "'", "''") & "'"
                        ' The WHERE clause uses the licence number returned by the remote row.
                        ' That number equals the local one used in the query, so every EMPRESA row
                        ' with that licence receives the key.
                        lsSQL = lsSQL & " WHERE empNroLicenca = '" & Replace(Trim(rst2.Fields("slcNroLicenca").Value), "'", "''") & "'"

                        With HSIS
                          .BDConexao.Execute(lsSQL)
                        End With

                      End If
                    End If
                  End If

                  rst2.Close()
                  cnt2.Close()
                  cnt2 = Nothing
                  cmmd = Nothing
10510:
                End If

10515:
                rstSIS_LIC_CONT.MoveNext()

              End While

            End If

          End If

        End If
      End If
    End If

' Reached by normal completion, by a failed host check and by both error branches below.
PROC_CLOSE:

    Call fVerificaChaveCripto()

    cnt2 = Nothing
    cmmd = Nothing
    rst2 = Nothing

    Exit Function

PROC_ERR:
    ' This one error number gets a connection message instead of the generic error dialog. Both
    ' branches close cnt2 and continue at PROC_CLOSE.
    If Err.Number = -2147467259 Then
      'Aqui só entra esta critica para a CR-77!!!!!!!
      MsgBox6("Não foi Possível Estabelecer a Conexão com o Serviço de Licenças, Contate o Suporte Mitadex!", 16)
      cnt2.Close()
      GoTo PROC_CLOSE
    End If
    ' liCountHost only receives the dialog's return value here. The label reported by Erl
    ' identifies the step where the failure happened.
    liCountHost = oErr.CR_ExibeErros(Err.Number, Err.Description, 16, "Verifica Chave Mitadex Lin.: " & Erl() & " SQL:" & lsSQL2)
    cnt2.Close()
    GoTo PROC_CLOSE


  End Function

  ''' <summary>
  ''' A path containing "RunTime\Bin" (case-sensitive) counts as running in the IDE. Otherwise the
  ''' result depends on whether a debugger is attached. If reading the path throws, the function
  ''' returns False.
  ''' </summary>
  Public Function InIDE() As Boolean
    Dim lDiagnosticIDE As Boolean = True, bInIDE As Boolean
    Try
      bInIDE = System.Windows.Forms.Application.ExecutablePath.IndexOf("RunTime\Bin") > -1
      If bInIDE = True Then Return True
      Return Debugger.IsAttached
    Catch ex As Exception
      lDiagnosticIDE = False
    End Try
    Return lDiagnosticIDE
  End Function


End Module
