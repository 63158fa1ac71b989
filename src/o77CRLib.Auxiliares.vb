Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VB6 = VBLibrary.VB6Methods
Imports ADODB
Imports System.Security.Cryptography
Imports System.IO
Imports System.Text
Imports System.Windows.Forms

Partial Friend Class o77CRLib

    ''' <summary>
    ''' Looks up the team code on the financial sheets for the given competence and company whose
    ''' allocation maps to the cost centre through MAPA_CUSTO. DISTINCT means each code is read
    ''' once. If several non-blank codes come back, the last one read wins. No rows gives "", while
    ''' rows with only blank codes leave the result unset.
    ''' </summary>
    Function CR_f77GetCodTimeFicha(ByVal pFichaCompet As Integer, ByVal pCodCCusto As String) As String

        Dim sSQL As String
        Dim rs As ADODB.Recordset

        Dim retCodTime As String

        On Error GoTo Trata_Erro

        sSQL = "select distinct fihcodtime from fichafinanc_header"
        sSQL = sSQL & " WHERE fihdatacompet = " & pFichaCompet
        sSQL = sSQL & " and fihCodEmpresa = '" & HSIS.CodEmpresa & "'"

        sSQL = sSQL & " and fihCodLotacao IN ("
        sSQL = sSQL & " select mapCodlotacao from MAPA_CUSTO"
        sSQL = sSQL & " WHERE mapCodEmpresa = '" & P_EmpLotac & "' "
        sSQL = sSQL & " AND mapCodCentroCusto = '" & Replace(pCodCCusto, "'", "''") & "' "
        sSQL = sSQL & " )"

        rs = HSIS.BDConexao.Execute(sSQL)

        If rs.EOF Then
            retCodTime = ""
        End If

        ' Blank codes are skipped, so a trailing blank row cannot overwrite a code found earlier.
        While Not rs.EOF
            If Trim(rs.Fields("fihCodTime").Value) <> "" Then
                retCodTime = Trim(rs.Fields("fihCodTime").Value)
            End If
            rs.MoveNext()
        End While

Trata_sair:

        ' rs is still Nothing if Execute failed, so it is closed only when a recordset was
        ' actually opened.
        If Not rs Is Nothing Then
            rs.Close()
        End If
        rs = Nothing

        CR_f77GetCodTimeFicha = retCodTime

        Exit Function

Trata_Erro:
        ' After the message the error path returns "" and resumes at Trata_sair, so the recordset
        ' is released on both paths.
        VB6.MsgBox6("Erro: " & Err.Number & " - " & Err.Description, MsgBoxStyle.Critical, "Aviso - CR_f77GetCodTimeFicha")
        retCodTime = ""

        Resume Trata_sair

    End Function

    ''' <summary>
    ''' Returns ttpTipoFolha from the first row linking this person type to a payroll flagged as
    ''' consolidating (tflFolhaConsolidadora = 1). With no match, or when an error is reported, the
    ''' result stays Nothing.
    ''' </summary>
    Function CR_f77GetFolhaConsolidadoraPorTipoPessoa(ByVal TipoPessoa As String) As String
        Dim rs As ADODB.Recordset
        Dim sSQL As String

        Try
            sSQL = String.Format("SELECT  
                    	ttpTipoFolha,
                    	tflDenominFolha,
                    	ttpTipoPessoa
                    FROM TIPOFOLHA_TIPOPESSOA
                     INNER JOIN TIPOFOLHA ON ttpCodEmpresa = tflCodEmpresa AND ttpTipoFolha = tflCodFolha
                    	WHERE ttpTipoPessoa = '{0}' AND tflFolhaConsolidadora = 1", Replace(TipoPessoa, "'", "''"))

            rs = HSIS.BDConexao.Execute(sSQL)

            If Not rs.EOF Then
                CR_f77GetFolhaConsolidadoraPorTipoPessoa = rs.Fields("ttpTipoFolha").Value
            End If

        Catch ex As Exception
            oErr.CR_TrataErros(0, ex.Message, 0, "GetFolhaConsolidadoraPorTipoPessoa")
        Finally
            ' The Finally block also runs after the Catch, and rs is Nothing if Execute threw.
            If Not rs Is Nothing Then rs.Close()
            rs = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Reads the option row for module, option and type, then returns the column that TipoCampo
    ''' selects: 1 string, 2 integer, 3 decimal, 4 date. Any other code, a missing row or an error
    ''' returns Nothing. A NULL column comes back as DBNull, not Nothing.
    ''' </summary>
    Function CR_f77GetConteudoOpcaoModulo(ByVal CodModulo As Integer, ByVal CodOpcao As Integer, ByVal CodTipo As Integer, ByVal TipoCampo As Integer) As Object
        Dim rs As ADODB.Recordset
        Dim sSQL As String
        Dim ret As Object = Nothing
        Try

            sSQL = String.Format("SELECT * FROM SIS_OPCAO_MODULO
                      WHERE cfgNroModulo = {0}
                       AND  cfgNroOpcao =  {1}
                       AND cfgTipo = {2}", CodModulo, CodOpcao, CodTipo)

            rs = HSIS.BDConexao.Execute(sSQL)

            If Not rs.EOF Then
                Select Case TipoCampo
                    Case 1 'String
                        ret = rs.Fields("cfgValorString").Value
                    Case 2 'Inteiro
                        ret = rs.Fields("cfgValorInt").Value
                    Case 3 'Decimal
                        ret = rs.Fields("cfgValorDec").Value
                    Case 4 'Datetime
                        ret = rs.Fields("cfgValorData").Value
                    Case Else
                        ret = Nothing
                End Select

            End If

            Return ret

        Catch ex As Exception
            oErr.CR_TrataErros(0, ex.Message, 0, "GetFolhaConsolidadoraPorTipoPessoa")
            Return Nothing
        Finally
            If Not rs Is Nothing Then rs.Close()
            rs = Nothing
        End Try
    End Function

    ''' <summary>
    ''' With a mask set, ClipText is returned instead of Text; an empty or missing mask returns Text
    ''' as typed.
    ''' </summary>
    Function GetTextBoxValue(ByVal field As VBLibrary.VB6MaskEdBox) As String
        If String.IsNullOrEmpty(field.Mask) Then
            Return field.Text
        Else
            Return field.ClipText
        End If
    End Function

    ''' <summary>
    ''' Replaces a NULL with a default by ADO type: "" for adVarChar, 0 for adSmallInt, adInteger
    ''' and adNumeric. Every other type, such as adChar or adDate, returns Nothing. Non-NULL values
    ''' are returned unchanged.
    ''' </summary>
    Function GetDBValue(ByVal field As ADODB.Field) As Object
        If IsDBNull(field.Value) Then
            Select Case field.Type
                Case DataTypeEnum.adVarChar
                    Return ""
                Case DataTypeEnum.adSmallInt, DataTypeEnum.adInteger
                    Return 0
                Case DataTypeEnum.adNumeric
                    Return 0
                Case Else
                    Return Nothing
            End Select
        Else
            Return field.Value
        End If
    End Function

End Class

''' <summary>
''' Holds text at exactly mTamanho characters. Example with size 5: "ab" becomes "ab" plus three
''' spaces, and "abcdefg" becomes "abcde".
''' </summary>
Class FixedString
    Dim mTamanho As Short
    Dim texto As String
    Sub New(ByVal Tamanho As Short)
        mTamanho = Tamanho
        texto = ""
        ' A new instance therefore starts as mTamanho spaces rather than an empty string.
        texto = texto.PadRight(mTamanho)
    End Sub
    Public Property Value() As String
        Get
            Return texto
        End Get
        Set(ByVal Value As String)
            If Value.Length > mTamanho Then
                texto = Value.Substring(0, mTamanho)
            Else
                texto = Value.PadRight(mTamanho)
            End If
        End Set
    End Property
End Class

Public Class DropDownTreeNode
    Inherits TreeNode
    Dim m_ComboBox As New ComboBox
    Public Property ComboBox() As ComboBox
        Get
            ' The style is applied again on every read, so it stays DropDownList even if a caller
            ' changed it on the combo after assigning it.
            m_ComboBox.DropDownStyle = ComboBoxStyle.DropDownList
            Return m_ComboBox
        End Get
        Set(ByVal value As ComboBox)
            m_ComboBox = value
            m_ComboBox.DropDownStyle = ComboBoxStyle.DropDownList
        End Set
    End Property
End Class

''' <summary>
''' Cifrar output is Base64 of a 16-byte salt, a 16-byte IV and the AES ciphertext, in that order.
''' Decifrar depends on that exact layout. Example: "abc" is 6 UTF-16 bytes, padded to one 16-byte
''' block, so 48 bytes in total and 64 Base64 characters.
''' </summary>
Public Class Simple3Des
    Implements ISimple3Des
    ''' <summary>
    ''' One AES object is shared by both methods. Each call sets its Key and IV before creating the
    ''' encryptor or decryptor.
    ''' </summary>
    Private Cifra As Aes = Aes.Create()
    Private Chave As String
    Private Function TruncateHash(ByVal key As String, ByVal salt() As Byte, ByVal length As Integer) As Byte()

        ' Derive the key from the text key and the salt (PBKDF2 with SHA-256)
        Dim kdf As New Rfc2898DeriveBytes(key, salt, 100000, HashAlgorithmName.SHA256)
        ' The length passed is KeySize \ 8, so the derived key always fits the AES key size.
        Return kdf.GetBytes(length)
    End Function
    Sub New(ByVal key As String)
        ' Keep the key: each text gets its own salt and IV.
        Chave = key
    End Sub

    Public Function Cifrar(ByVal plaintext As String) As String Implements ISimple3Des.Cifrar

        ' Convert the plaintext string to a byte array.  
        Dim plaintextBytes() As Byte = Encoding.Unicode.GetBytes(plaintext)

        ' A random salt and IV for this text, written in front of it for Decifrar.
        Dim salt(15) As Byte
        Using rng As New RNGCryptoServiceProvider
            rng.GetBytes(salt)
        End Using
        ' The key comes from the stored text key plus this call's salt, so the same text encrypted
        ' twice gives different output.
        Cifra.Key = TruncateHash(Chave, salt, Cifra.KeySize \ 8)
        Cifra.GenerateIV()

        ' Create the stream.
        Dim ms As New System.IO.MemoryStream
        ' The salt and IV go into the stream before the CryptoStream is attached, so they stay
        ' unencrypted at the front.
        ms.Write(salt, 0, salt.Length)
        ms.Write(Cifra.IV, 0, Cifra.IV.Length)
        ' Create the encoder to write to the stream.
        Dim encStream As New CryptoStream(ms, Cifra.CreateEncryptor(), System.Security.Cryptography.CryptoStreamMode.Write)

        ' Use the crypto stream to write the byte array to the stream.
        encStream.Write(plaintextBytes, 0, plaintextBytes.Length)

        ' Flush the buffer.
        encStream.FlushFinalBlock()

        ' Convert the encrypted stream to a printable string.
        Return Convert.ToBase64String(ms.ToArray)
    End Function

    Public Function Decifrar(ByVal encryptedtext As String) As String Implements ISimple3Des.Decifrar
        Dim retVal As String

        Try
            'Convert the encrypted text string to a byte array.
            Dim encryptedBytes() As Byte = Convert.FromBase64String(encryptedtext)

            ' The salt and the IV that Cifrar wrote in front of the encrypted bytes.
            Dim salt(15) As Byte, iv(15) As Byte
            ' Input shorter than 32 bytes makes Array.Copy throw, which ends in the Catch and
            ' returns "".
            Array.Copy(encryptedBytes, 0, salt, 0, 16)
            Array.Copy(encryptedBytes, 16, iv, 0, 16)
            ' The key is derived again from the stored salt, with the same iterations and length
            ' as in Cifrar.
            Cifra.Key = TruncateHash(Chave, salt, Cifra.KeySize \ 8)
            Cifra.IV = iv

            ' Create the stream.
            Dim ms As New System.IO.MemoryStream

            ' Create the decoder to write to the stream.
            Dim decStream As New CryptoStream(ms, Cifra.CreateDecryptor(), System.Security.Cryptography.CryptoStreamMode.Write)

            ' Use the crypto stream to write the byte array to the stream.
            decStream.Write(encryptedBytes, 32, encryptedBytes.Length - 32)

            ' Flush the buffer.
            decStream.FlushFinalBlock()

            ' Convert the plaintext stream to a string.
            retVal = Encoding.Unicode.GetString(ms.ToArray)
        Catch ex As Exception
            'Caso a senha não possa ser decifrada
            retVal = ""
        End Try

        Return retVal

    End Function

    ''' <summary>
    ''' Builds a new instance with the given key for each call, so the shared AES object is not
    ''' reused between calls.
    ''' </summary>
    Public Function Cifrar(texto As String, chave As String) As String Implements ISimple3Des.Cifrar
        Dim crypto As New Simple3Des(chave)
        Return crypto.Cifrar(texto)
    End Function

    ''' <summary>
    ''' Decrypts with a fresh instance for chave. A failed decryption returns "".
    ''' </summary>
    Public Function Decifrar(texto As String, chave As String) As String Implements ISimple3Des.Decifrar
        Dim crypto As New Simple3Des(chave)
        Try
            Return crypto.Decifrar(texto)
        Catch ex As CryptographicException
            System.Windows.Forms.MessageBox.Show("A senha informada não pode ser decifrada.", "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return ""
        End Try

    End Function
End Class
