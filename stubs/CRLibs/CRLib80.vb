' Stand-in for the company library CRLib80 (CRBiblioteca): the general helpers the program calls,
' written from its call sites. Dates and numbers become SQL literals for the database kinds the
' stand-ins serve (PostgreSQL, kind 3); the activation-key check always refuses.
Imports System.Globalization

Namespace CRLib80

    Public Enum crEnumTipoErro
        crErroSistema = 0
    End Enum

    Public Class CRBiblioteca

        Public Enum enumTipoBanco
            Oracle = 1
            Postgres = 3
        End Enum

        Private Shared ReadOnly FormatosData As String() = {"d/M/yyyy", "d/M/yyyy H:mm:ss", "yyyy-M-d", "yyyy-M-d H:mm:ss", "ddMMyyyy"}

        ' The text of a masked box: without the mask's literals when it has a mask.
        Public Shared Function GetTextBoxValue(ByVal box As VBLibrary.VB6MaskEdBox) As String
            Return If(String.IsNullOrEmpty(box.Mask), box.Text, box.ClipText)
        End Function

        ' A date (Date, or dd/mm/yyyy text) as yyyy-mm-dd; text that is no such date as it is.
        Friend Shared Function DataISO(ByVal Data As Object) As String
            Dim tc As TypeCode = Convert.GetTypeCode(Data)
            If tc = TypeCode.DateTime Then Return CDate(Data).ToString("yyyy-MM-dd")
            Dim s As String = If(tc = TypeCode.DBNull, "", Trim(CStr(Data)))
            Dim d As Date
            If Date.TryParseExact(s, FormatosData, CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then s = d.ToString("yyyy-MM-dd")
            Return s
        End Function

        ' A date as an SQL literal 'yyyy-mm-dd'; an empty date gives NULL.
        Public Function CR_FormatData(ByVal Data As Object, ByVal TipoBanco As Short) As String
            Dim s As String = DataISO(Data)
            Return If(s = "", "NULL", "'" & Replace(s, "'", "''") & "'")
        End Function

        Public Function CR_fFormatData(ByVal Data As String, ByVal TipoBanco As Short) As String
            Return CR_FormatData(Data, TipoBanco)
        End Function

        Public Function CR_FormatDataEdit(ByVal Data As Object, ByVal TipoBanco As Short, ByVal Mascara As String) As String
            Return CR_FormatData(Data, TipoBanco)
        End Function

        ' "1.234,56" or "1234.56" as an SQL number 1234.56; empty gives 0.
        Public Function CR_DesformatVlr(ByVal Valor As String) As String
            Return Val(Normaliza(Valor)).ToString(CultureInfo.InvariantCulture)
        End Function

        Public Function CR_fDesformatVlr(ByVal Valor As Object) As String
            Return CR_DesformatVlr(If(Convert.GetTypeCode(Valor) = TypeCode.DBNull, "", CStr(Valor)))
        End Function

        ' A field or text value as a Double; NULL or empty gives 0.
        Public Function CR_fFormataValor(ByVal Valor As Object) As Double
            Select Case Convert.GetTypeCode(Valor)
                Case TypeCode.Empty, TypeCode.DBNull : Return 0
                Case TypeCode.String : Return Val(Normaliza(CStr(Valor)))
                Case Else : Return CDbl(Valor)
            End Select
        End Function

        ' Text written with a decimal comma ("1.234,56") in the form Val reads ("1234.56").
        Private Shared Function Normaliza(ByVal s As String) As String
            s = Trim(s)
            If InStr(s, ",") > 0 Then s = Replace(Replace(s, ".", ""), ",", ".")
            Return s
        End Function

        Public Function CR_fCheckTexto(ByVal Texto As String) As String
            Return Replace(Texto, "'", "''")
        End Function

        Public Function CR_fQuoteEmpNome(ByVal Nome As String) As String
            Return Replace(Nome, "'", "''")
        End Function

        ' Removes the accents; with Especiais also every character other than letters, digits
        ' and spaces.
        Public Function CR_fEliminaAcentos(ByVal Texto As String, Optional ByVal Especiais As Boolean = False) As String
            Const Com As String = "áàâãäéèêëíìîïóòôõöúùûüçñÁÀÂÃÄÉÈÊËÍÌÎÏÓÒÔÕÖÚÙÛÜÇÑ"
            Const Sem As String = "aaaaaeeeeiiiiooooouuuucnAAAAAEEEEIIIIOOOOOUUUUCN"
            Dim sb As New System.Text.StringBuilder
            For Each c As Char In If(Texto, "")
                Dim i As Integer = Com.IndexOf(c)
                If i >= 0 Then c = Sem(i)
                If Not Especiais OrElse Char.IsLetterOrDigit(c) OrElse c = " "c Then sb.Append(c)
            Next
            Return sb.ToString
        End Function

        ' True when the 11 digits of the CPF carry valid check digits.
        Public Function CR_fCalcDgCPF(ByVal CPF As String) As Boolean
            Dim d As String = New String(If(CPF, "").Where(AddressOf Char.IsDigit).ToArray)
            If d.Length <> 11 Then Return False
            For n As Integer = 9 To 10
                Dim soma As Integer = 0
                For i As Integer = 0 To n - 1
                    soma += Val(d(i)) * (n + 1 - i)
                Next
                If (soma * 10 Mod 11) Mod 10 <> Val(d(n)) Then Return False
            Next
            Return True
        End Function

        Public Function CR_fUltimoDiaMes(ByVal Mes As Short, ByVal Ano As Short) As Short
            Return Date.DaysInMonth(Ano, Mes)
        End Function

        ' Cuts (does not round) to Casas decimal places.
        Public Function CR_fTrunca(ByVal Valor As Double, ByVal Casas As Integer) As Double
            Dim f As Decimal = CDec(10 ^ Casas)
            Return Decimal.Truncate(CDec(Valor) * f) / f
        End Function

        Public Function CR_fAjustaDireita(ByVal Texto As String, ByVal Tamanho As Integer, ByVal Preenche As String) As String
            Return Trim(Texto).PadLeft(Tamanho, CChar(Preenche))
        End Function

        Public Function CR_fNomeDoMes(ByVal Mes As Short, ByVal Abreviado As Boolean) As String
            Dim nome As String = Split("Janeiro Fevereiro Março Abril Maio Junho Julho Agosto Setembro Outubro Novembro Dezembro")(Mes - 1)
            Return If(Abreviado, Left(nome, 3), nome)
        End Function

        Public Function CR_fCHex2Decimal(ByVal Hexa As String) As Integer
            Return CInt(Val("&H" & Trim(Hexa)))
        End Function

        ' The activation-key check of the licence: the stand-in holds no keys and refuses.
        Public Function CR_f77ValidaChaveAtivacao(ByVal Texto As String, ByVal Produto As Integer, ByVal Chave As Integer) As Boolean
            Return False
        End Function

    End Class

End Namespace
