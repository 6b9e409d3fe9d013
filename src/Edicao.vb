' Text helpers for parsing loosely formatted numbers, formatting amounts with a thousands mask or
' fixed width, padding, stripping accents, punctuation and non-digits, applying document-number
' masks, and truncating decimals. CampoSemEdicao chains Fil2 and then Filtro before dropping
' separators, and FormatarCpf and FormatarCnpj chain LimparFormatoNumerico into Vb6Format. All
' methods are shared and keep no state.
Namespace Validate
Friend Class Edicao
    Private Const mcstrEspaco As String = " "
    ''' <summary>
    ''' Shared by EditarNumero and edtf: thousands grouping, at least one integer digit and always
    ''' two decimals, with the separators taken from the current culture.
    ''' </summary>
    Public Const gcstrMask As String = "###,###,##0.00"

    ''' <summary>
    ''' Replaces each {i} with Args(i) by plain text substitution, so braces need no escaping and
    ''' placeholders without a matching argument stay in the message; with no arguments the bounds
    ''' are 0 to -1 and the text is returned unchanged.
    ''' </summary>
    Public Shared Function BuildMsg(ByRef BaseMsg As String, ByVal ParamArray Args() As Object) As String
        Dim i As Integer
        Dim s As String
        Dim strMsg As String
        strMsg = BaseMsg
        For i = LBound(Args) To UBound(Args)
            s = "{" & i & "}"
            strMsg = Replace(strMsg, s, Args(i))
        Next
        BuildMsg = strMsg
    End Function

    Public Shared Function StringToDouble(ByVal InputString As String) As Double
        Dim i As Integer
        Dim bDigitFound As Boolean
        Dim buf() As Byte

        ' Only the low byte of each UTF-16 character is inspected; any other character is blanked
        ' with its high byte, so a sign such as "€" becomes a space. Every separator becomes a space
        ' and only the last one is restored as the decimal point, since Val skips spaces:
        ' "-1.234,56" gives "-1 234.56", which is -1234.56. A minus is kept only before any digit,
        ' separator or earlier minus.
        buf = System.Text.Encoding.Unicode.GetBytes(InputString)
        Dim bufLen As Integer = UBound(buf)
        Dim lPontoDecimal As Integer = -1
        For i = 0 To bufLen Step 2
            Select Case buf(i)
                Case 48 To 57
                    bDigitFound = True
                Case 44, 46
                    buf(i) = 32
                    lPontoDecimal = i
                    bDigitFound = True
                Case 45
                    If bDigitFound Then buf(i) = 32
                    bDigitFound = True
                Case Else
                    buf(i) = 32
                    buf(i + 1) = 0
            End Select
        Next i
        ' With a single separator it is always taken as the decimal point, so "1,234" gives 1.234,
        ' not 1234.
        If lPontoDecimal >= 0 Then
            buf(lPontoDecimal) = 46
        End If
        ' Val reads up to the first character it cannot use and returns 0 for an empty or
        ' all-blank string.
        StringToDouble = Val(System.Text.Encoding.Unicode.GetString(buf))
    End Function

    ''' <summary>
    ''' For example "1.234,5" parses as 1234.5 and is formatted as 1,234.50 under an English
    ''' culture.
    ''' </summary>
    Public Shared Function EditarNumero(ByVal InputString As String) As String
        Return Format(StringToDouble(InputString), gcstrMask)
    End Function

    ''' <summary>
    ''' IsNumeric and CDbl both follow the current culture; anything IsNumeric rejects yields 0
    ''' instead of an error, and the ByRef argument is not changed.
    ''' </summary>
    Public Shared Function GetVal(ByRef Valor As String) As Double
        If IsNumeric(Valor) Then
            GetVal = CDbl(Valor)
        Else
            GetVal = 0
        End If
    End Function

    ''' <summary>
    ''' Right-aligns Trim(Campo) in NrCasas characters filled with the first character of Caracter;
    ''' longer values keep only their rightmost NrCasas characters. A "0" with "0" fill is blanked
    ''' unless ImprimirZero, so PEsq(3, "0", "0") gives three spaces while PEsq(3, "0", "7") gives
    ''' "007".
    ''' </summary>
    Public Shared Function PEsq(ByVal NrCasas As Integer, ByVal Caracter As String, ByVal Campo As String, Optional ByVal ImprimirZero As Boolean = False) As String
        Dim Formato As String, Zero As String

        Zero = Trim(Campo)
        If Zero = "0" And Caracter = "0" And Not ImprimirZero Then Zero = mcstrEspaco : Caracter = mcstrEspaco
        Formato = New String(CChar(Caracter), NrCasas) & Zero
        PEsq = Right(Formato, NrCasas)
    End Function

    ''' <summary>
    ''' The amount is rounded to cents, scaled to a whole number and zero-padded before the
    ''' separator goes in, and the result is cut again to NrCasas, so a separator costs a leading
    ''' digit: 12.5 with NrCasas 6 gives "001250", then "0012,50", then "012,50".
    ''' </summary>
    Public Shared Function ValorEmTextoParaEnvio(ByVal NrCasas As Short, ByVal Valor As Decimal, Optional ByVal Separador As String = "") As String
        Dim ValorString As String

        ValorString = Format(Int(System.Math.Round(Valor, 2) * 100), "")
        ValorString = Right(New String("0"c, NrCasas) & ValorString, NrCasas)
        ValorEmTextoParaEnvio = Right(Left(ValorString, Len(ValorString) - 2) & Separador & Right(ValorString, 2), NrCasas)

    End Function

    ''' <summary>
    ''' Left-pads the masked value with spaces up to Tamanho; a longer formatted value is returned
    ''' whole, not cut. With Tamanho 10, 1234.5 gives two spaces before "1,234.50" in an English
    ''' culture.
    ''' </summary>
    Public Shared Function edtf(ByVal Tamanho As Integer, ByRef Valor As Decimal) As String
        Dim strSpace As String = Nothing
        Dim ValorEmTexto As String

        ValorEmTexto = Format(Valor, gcstrMask)
        If Tamanho >= Len(ValorEmTexto) Then
            strSpace = Space(Tamanho - Len(ValorEmTexto))
        End If
        edtf = strSpace & ValorEmTexto
    End Function

    ''' <summary>
    ''' NUL characters become spaces and accents are folded before the listed separators and spaces
    ''' are dropped, so "12.345-6/7" gives "1234567"; when nothing remains the result is Nothing
    ''' rather than an empty string.
    ''' </summary>
    Public Shared Function CampoSemEdicao(ByVal campo As String) As String
        Dim strSemEdicao As String = Nothing
        Dim l As Short
        campo = Filtro(Fil2(campo))
        For l = 1 To CShort(Len(campo))
            If InStr(" :.,/-\_;", Mid(campo, l, 1)) = 0 Then
                strSemEdicao = strSemEdicao & Mid(campo, l, 1)
            End If
        Next
        CampoSemEdicao = strSemEdicao
    End Function

    ''' <summary>
    ''' The Mid statement rewrites each NUL character in place, so the length of the string never
    ''' changes.
    ''' </summary>
    Public Shared Function Fil2(ByVal inputString As String) As String
        Dim l As Integer

        For l = 1 To Len(inputString)
            If Asc(Mid(inputString, l, 1)) = 0 Then
                Mid(inputString, l, 1) = mcstrEspaco
            End If
        Next
        Fil2 = inputString
    End Function

    Public Shared Function Filtro(ByVal inputString As String) As String
        Dim strAcentuados As String
        Dim strSemAcento As String
        Dim l As Integer
        Dim c As Integer

        ' Each character maps to the one at the same index in strSemAcento, so both strings must
        ' keep the same length. Apostrophe and backtick become spaces.
        strAcentuados = "ÁáÀàÂâÃãÄäÅåÉéÈèÊêËëÍíÌìÎîÏïÓóÒòÔôÕõÖöÚúÙùÛûÜüÇçªº¦'`§µ€"
        ' Besides the accents, ª and º become '.', ¦ becomes '!', § becomes '.', µ becomes 'A' and
        ' € becomes 'C'.
        strSemAcento = "AaAaAaAaAaAaEeEeEeEeIiIiIiIiOoOoOoOoOoUuUuUuUuCc..!  .AC"
        For l = 1 To Len(inputString)
            c = InStr(strAcentuados, Mid(inputString, l, 1))
            If c <> 0 Then
                Mid(inputString, l, 1) = Mid(strSemAcento, c, 1)
            End If
        Next
        Filtro = inputString
    End Function
    ' Omite o valor 0
    Public Shared Function OmitirZero(ByVal Valor) As String
        On Error GoTo L0
        ' The comparison uses VB conversion, so a value equal to False, such as 0, returns
        ' Nothing; a value that cannot be compared raises an error, which the handler at L0 also
        ' turns into Nothing.
        If Valor = False Then Return Nothing
        Return Valor
L0:
        Return Nothing
    End Function


    ''' <summary>
    ''' Non-digits are dropped first, so "123.456.789-01" and "12345678901" both give
    ''' 123.456.789-01; with the ! fill, fewer digits leave blanks in the last slots and extra
    ''' digits are appended after the mask.
    ''' </summary>
    Public Shared Function FormatarCpf(cpf As String) As String
        cpf = LimparFormatoNumerico(cpf)
        Return Vb6Format(cpf, "!@@@\.@@@\.@@@\-@@")
    End Function

    ''' <summary>
    ''' Works like FormatarCpf with a 14-slot mask: "12345678000190" gives 12.345.678/0001-90.
    ''' </summary>
    Public Shared Function FormatarCnpj(cnpj As String) As String
        cnpj = LimparFormatoNumerico(cnpj)
        Return Vb6Format(cnpj, "!@@\.@@@\.@@@\/@@@@\-@@")
    End Function

    ''' <summary>
    ''' Mask characters: @ takes the next character of texto, \ shows the next mask character as
    ''' it is, and ! fills the @ from the left; without it they fill from the right, so a short
    ''' texto leaves spaces at the left. Characters of texto beyond the @ are added at the end.
    ''' </summary>
    Public Shared Function Vb6Format(texto As String, mascara As String) As String
        Dim vagas As Integer = 0
        Dim i As Integer
        ' This first pass counts the @ slots; stepping over the character after each \ keeps an
        ' escaped @ from being counted.
        For i = 0 To mascara.Length - 1
            If mascara(i) = "\"c Then
                i += 1
            ElseIf mascara(i) = "@"c Then
                vagas += 1
            End If
        Next
        ' Padding texto to the slot count keeps texto(proximo) inside the string in the second
        ' loop.
        texto = If(mascara.Contains("!"), texto.PadRight(vagas), texto.PadLeft(vagas))

        Dim result As New System.Text.StringBuilder(mascara.Length)
        Dim proximo As Integer = 0
        For i = 0 To mascara.Length - 1
            Select Case mascara(i)
                Case "\"c
                    i += 1
                    result.Append(mascara(i))
                Case "@"c
                    result.Append(texto(proximo))
                    proximo += 1
                Case "!"c
                Case Else
                    result.Append(mascara(i))
            End Select
        Next
        ' Substring(proximo) is empty when texto fit exactly; any extra characters follow the
        ' masked output.
        Return result.ToString() & texto.Substring(proximo)
    End Function

    Public Shared Function LimparFormatoNumerico(numeroFormatado As String) As String
        Dim characters As Char() = numeroFormatado.ToCharArray()
        Dim ch As Char
        Dim result As New System.Text.StringBuilder(numeroFormatado.Length)
        For Each ch In characters
            ' Char.IsDigit accepts any Unicode decimal digit, not only 0 to 9.
            If Char.IsDigit(ch) Then
                result.Append(ch)
            End If
        Next
        Return result.ToString()
    End Function

    ''' <summary>
    ''' Returns the text between the first inicio and the first fim after it, with both markers left
    ''' out: "a&lt;b&gt;c" with "&lt;" and "&gt;" gives "b"; a missing marker gives an empty string,
    ''' and IndexOf with a string argument compares in a culture-sensitive way.
    ''' </summary>
    Public Shared Function ExtrairTexto(origem As String, inicio As String, fim As String) As String
        If String.IsNullOrEmpty(origem) Then
            Return String.Empty
        End If
        Dim iniciop As Integer = origem.IndexOf(inicio)
        If iniciop < 0 Then
            Return String.Empty
        End If
        iniciop = iniciop + inicio.Length
        Dim fimp As Integer = origem.IndexOf(fim, iniciop)
        ' A missing fim makes IndexOf return -1, below iniciop; a fim right after inicio gives a
        ' zero-length Substring.
        If fimp < iniciop Then
            Return String.Empty
        End If
        Return origem.Substring(iniciop, (fimp - iniciop))
    End Function

    Public Shared Function TruncarCasas(valor As Decimal, Optional casasDecimais As Integer = 2) As Decimal
        ' The power is computed as a Double and converted to Decimal; Truncate drops toward zero,
        ' so 2.789 becomes 2.78 and -2.789 becomes -2.78.
        Dim multiplier As Decimal = 10 ^ casasDecimais
        Return Decimal.Truncate(valor * multiplier) / multiplier
    End Function


End Class
End Namespace
