Option Explicit On
Option Infer On

Imports System.Globalization

Namespace Validate
Friend Module DataHora

    '---------------------------------------------------------------------------------------
    ' Module    : DataHora
    ' Purpose   : Rotinas de manipulação de datas e horas
    '---------------------------------------------------------------------------------------

    Private Const mcstrNomeModulo As String = "DataHora"

    ''' <summary>
    ''' Day 0 of OLE Automation dates (ToOADate = 0), used across the module to mean "no date".
    ''' </summary>
    Public Const gcdtmZero As Date = #12/30/1899# ' 0 do VBA
    Public Const gcDataMin As Date = #1/1/0100# ' Menor data do VBA
    Public Const gcDataMax As Date = #12/31/9999# ' Maior data do VBA

    ''' <summary>
    ''' In .NET custom formats "/" stands for the current culture's date separator, so text built
    ''' with this and gcMonthYearFmt follows regional settings.
    ''' </summary>
    Public Const gcstrFmtData As String = "dd/MM/yyyy"
    Public Const gcMonthYearFmt As String = "MM/yyyy"

    ' API Definitions

    Private Const LOCALE_SYSTEM_DEFAULT As Integer = &H800
    Private Const LOCALE_USER_DEFAULT As Integer = &H400
    Private Const LOCALE_NEUTRAL As Integer = &H0
    Private Const LOCALE_SYEARMONTH As Integer = 4102        ' year month format
    Private Const LOCALE_IDATE As Integer = &H21          ' short date format ordering, 0-MDY, 1-DMY, 2-YMD
    Private Const LOCALE_SDATE As Integer = &H1D          ' date separator
    Private Const LOCALE_SSHORTDATE As Integer = &H1F           ' short date format template

    'Windows API Functions

    Private Declare Function GetLocaleInfo Lib "kernel32" Alias "GetLocaleInfoA" (ByVal Locale As Integer, ByVal LCType As Integer, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.AnsiBStr)>
                                                   ByRef lpLCData As String, ByVal cchData As Integer) As Integer

    ''' <summary>
    ''' The "yyyyMM" text is converted implicitly to Integer: 15 March 2015 → 201503.
    ''' </summary>
    Function AnoMes(ByVal InputDate As Date) As Integer

        ' Monta uma data AAAAMM a partir de uma data

        AnoMes = Format(InputDate, "yyyyMM")

    End Function

    ''' <summary>
    ''' Only six-digit values are accepted: 201503 → 1 March 2015; anything else, or a conversion
    ''' error, gives gcdtmZero.
    ''' </summary>
    Function AnoMesToDate(ByVal InputAnoMes As Integer) As Date

        ' Gera uma data no primeiro dia do mês dado em AnoMes (inteiro = AAAAMM)

        On Error GoTo Failed

        Dim strData As String

        strData = CStr(InputAnoMes)

        If Len(strData) = 6 Then
            AnoMesToDate = DateSerial(CInt(Val(Left(strData, 4))), CInt(Val(Right(strData, 2))), 1)
            Exit Function
        End If

Failed:
        AnoMesToDate = gcdtmZero

    End Function


    Function ChangeDate(ByRef InputDate As String, ByRef KeyAscii As Short, Optional ByVal MonthYearFormat As Boolean = False,
    Optional ByVal MinDate As Object = Nothing, Optional ByVal MaxDate As Object = Nothing) As String

        ' Altera uma data, incrementando ou decrementando a data digitada pelo usuário de acordo com o
        ' argumento KeyAscii: "+" soma e "-" subtrai um dia (ou um mês, se MonthYearFormat = True)
        Const CHGDATE_INC As Short = 1
        Const CHGDATE_DEC As Short = -1

        Dim shtIncremento As Short
        Dim strData As String

        Select Case KeyAscii
            Case 43 ' "+"
                shtIncremento = CHGDATE_INC
            Case 45 ' "-"
                shtIncremento = CHGDATE_DEC
            Case Else
                ' Any other key returns Nothing and leaves KeyAscii unchanged.
                Exit Function
        End Select

        ' KeyAscii is ByRef; zeroing it marks the "+" or "-" as consumed even when no new date
        ' results.
        KeyAscii = 0

        If Len(InputDate) <> 0 Then
            ' Normalizing first lets compact input such as "12122015" be stepped as well.
            strData = ValidateDate(InputDate, MonthYearFormat, MinDate, MaxDate)
            If Len(strData) <> 0 Then
                If MonthYearFormat Then
                    strData = CStr(DateAdd(DateInterval.Month, shtIncremento, CDate(strData)))
                Else
                    strData = CStr(DateAdd(DateInterval.Day, shtIncremento, CDate(strData)))
                End If
                ' A stepped date outside MinDate or MaxDate returns Nothing, as does input that
                ' fails ValidateDate, so Nothing means no new value.
                If IsNothing(MinDate) OrElse CDate(strData) >= CDate(MinDate) Then
                    If IsNothing(MaxDate) OrElse CDate(strData) <= CDate(MaxDate) Then
                        If MonthYearFormat Then
                            ChangeDate = Format(CDate(strData), gcMonthYearFmt)
                        Else
                            ChangeDate = FormatDateTime(CDate(strData), DateFormat.ShortDate)
                        End If
                    End If
                End If
            End If
        End If

    End Function

    Function DateToString(ByVal InputDate As Date, Optional ByVal MonthYearFormat As Boolean = False) As String

        ' Converte uma data para string MM/AAAA ou para string DD/MM/AAAA, retornando String.Empty,
        ' quando a data dada não contiver valor (gcdtmZero ou Date.MinValue). Observação: gcdtmZero corresponde a 30/12/1899

        If Not TemData(InputDate) Then
            DateToString = String.Empty
        ElseIf MonthYearFormat Then
            DateToString = InputDate.ToString(gcMonthYearFmt)
        Else
            DateToString = InputDate.ToString(gcstrFmtData)
        End If

    End Function

    Function DaysInMonth(ByVal InputDate As Date) As Short

        ' Retorna o número de dias de um mês dado por InputDate

        Dim shtAno As Short

        Select Case Month(InputDate)
            Case 1, 3, 5, 7, 8, 10, 12
                DaysInMonth = 31
            Case 4, 6, 9, 11
                DaysInMonth = 30
            Case 2
                shtAno = CShort(Year(InputDate))
                ' And binds tighter than Or, so this reads (divisible by 4 and not by 100) or
                ' divisible by 400: 1900 gives 28 days, 2000 gives 29.
                If shtAno Mod 4 = 0 And shtAno Mod 100 <> 0 Or shtAno Mod 400 = 0 Then
                    DaysInMonth = 29
                Else
                    DaysInMonth = 28
                End If
        End Select

    End Function

    Function DiaUm(ByVal InputDate As Date) As Date

        ' Retorna a data do primeiro dia do mês

        DiaUm = DateSerial(Year(InputDate), Month(InputDate), 1)

    End Function

    Function DiaUltimo(ByVal inputDate As Date) As Date

        ' Retorna a data do último dia do mês

        DiaUltimo = DateSerial(Year(inputDate), Month(inputDate) + 1, 0)

    End Function

    ''' <summary>
    ''' Only gcdtmZero returns Nothing; Date.MinValue is formatted as "01/0001".
    ''' </summary>
    Function GetMonthYear(ByVal InputDate As Date) As String

        ' Retorna uma string "mm/aaaa" correspondente a uma data dada por InputDate
        ' Retorna Nothing (string nula), se InputDate = gcdtmZero

        If InputDate = gcdtmZero Then Return Nothing

        GetMonthYear = Format(InputDate, gcMonthYearFmt)

    End Function

    ''' <summary>
    ''' Each date is packed as year + month/100 + day/10000 (15/03/2020 → 2020.0315) and the
    ''' difference truncated, so a year counts only once its month and day are reached: 16/03/2000
    ''' to 15/03/2020 gives 19. Int rounds down, so an end before the start gives a negative count.
    ''' </summary>
    Function NumeroDeAnos(ByVal DataInicial As Date, ByVal DataFinal As Date) As Short

        ' Determina o número de anos entre as datas DataInicial e DataFinal
        NumeroDeAnos = CShort(Int((Year(DataFinal) + (Month(DataFinal) * 0.01) + Day(DataFinal) * 0.0001) -
            ((Year(DataInicial) + (Month(DataInicial) * 0.01) + Day(DataInicial) * 0.0001))))

    End Function

    Function PegarMes(ByVal NumeroMes As Short, Optional ByVal MesLongo As Boolean = False) As String

        ' Retorna o nome de um mês de acordo com o argumento NumeroMes

        Dim strMes As String = Nothing

        Select Case NumeroMes
            Case 1
                strMes = "janeiro"
            Case 2
                strMes = "fevereiro"
            Case 3
                strMes = "março"
            Case 4
                strMes = "abril"
            Case 5
                strMes = "maio"
            Case 6
                strMes = "junho"
            Case 7
                strMes = "julho"
            Case 8
                strMes = "agosto"
            Case 9
                strMes = "setembro"
            Case 10
                strMes = "outubro"
            Case 11
                strMes = "novembro"
            Case 12
                strMes = "dezembro"
        End Select

        ' For a number outside 1–12, strMes is Nothing; Left turns it into "", so the short form
        ' returns "" and the long form Nothing.
        If Not MesLongo Then

            ' Gera o nome condensado (os 3 primeiros caracteres)

            strMes = Left(strMes, 3)

        End If

        PegarMes = strMes

    End Function

    ''' <summary>
    ''' Unmatched or empty names return 0; the prefixes are PegarMes's short names, so those names
    ''' map back to their numbers.
    ''' </summary>
    Function NumeroMes(ByVal NomeMes As String) As Short

        ' Retorna o número de um mês de acordo com o argumento NomeMes (nome em português, longo ou
        ' sigla de 3 caracteres; a diferença entre maiúsculas e minúsculas é ignorada)

        Select Case UCase(Left(NomeMes, 3))
            Case "JAN"
                NumeroMes = 1
            Case "FEV"
                NumeroMes = 2
            Case "MAR"
                NumeroMes = 3
            Case "ABR"
                NumeroMes = 4
            Case "MAI"
                NumeroMes = 5
            Case "JUN"
                NumeroMes = 6
            Case "JUL"
                NumeroMes = 7
            Case "AGO"
                NumeroMes = 8
            Case "SET"
                NumeroMes = 9
            Case "OUT"
                NumeroMes = 10
            Case "NOV"
                NumeroMes = 11
            Case "DEZ"
                NumeroMes = 12
        End Select

    End Function

    Function StringToDate(ByRef InputDate As String) As Date

        ' Converter uma string, em formato de Data, em um valor Data

        ' Retorna gcdtmZero, se a string não designar um valor válido de data

        Dim strData As String

        On Error GoTo Failed

        If Len(Trim(InputDate)) = 0 Then Return gcdtmZero

        ' CDate accepts whatever the current culture reads as a date; only when it fails does
        ' ValidateDate try compact forms such as "12122015".
        StringToDate = CDate(InputDate)

        Exit Function

Failed:

        strData = ValidateDate(InputDate)

        If Len(strData) = 0 Then Return gcdtmZero

        StringToDate = CDate(strData)

    End Function

    Function ValidateDate(ByVal InputDate As String, Optional ByVal MonthYearFormat As Boolean = False,
            Optional ByVal MinDate As Object = Nothing, Optional ByVal MaxDate As Object = Nothing) As String

        ' Se o argumento InputDate é uma string de tamanho padrão para uma data, separada e possivelmente
        ' em formato reduzido, retorna uma string "DD/MM/AAAA" se MonthYearFormat = False ou "MM/AAAA" se
        ' MonthYearFormat = True correspondente a esta data. Retorna string vazia se a string não corresponde
        ' a uma data válida

        Dim intLen As Integer, intInd As Integer
        Dim blnSeparator As Boolean

        intLen = Len(InputDate)

        If intLen = 0 Then
            Return String.Empty
        End If

        ' Only one kind of separator is normalized: "/" first, else ".", else "-"; intInd keeps
        ' the position of the first one found.
        intInd = InStr(1, InputDate, "/", CompareMethod.Binary)

        If intInd = 0 Then

            ' Caso tenha um separador diferente de "/"

            intInd = InStr(1, InputDate, ".", CompareMethod.Binary)

            If intInd > 0 Then
                InputDate = Replace(InputDate, ".", "/")
            Else
                intInd = InStr(1, InputDate, "-", CompareMethod.Binary)
                If intInd > 0 Then InputDate = Replace(InputDate, "-", "/")
            End If

        End If

        ' Determina se InputDate tem algum separador entre dados

        blnSeparator = (intInd > 1)

        ' blnSeparator holds only when a separator follows at least one character; otherwise the
        ' length-based splits below apply.
        If MonthYearFormat Then

            ' Trata data mensal (no formato "mm/yyyy")

            If Not blnSeparator Then
                ' Even length means a two-digit month: "032015" → "03/2015"; odd means one digit:
                ' "32015" → "3/2015".
                If intLen Mod 2 = 0 Then
                    ' Data fornecida sem separador e em 2 dígitos para o mês
                    InputDate = Left(InputDate, 2) & "/" & Mid(InputDate, 3)
                Else
                    ' Data fornecida sem separador e em 1 dígitos para o mês
                    InputDate = Left(InputDate, 1) & "/" & Mid(InputDate, 2)
                End If
            End If

        Else

            ' Data completa (não mensal)

            If blnSeparator Then

                ' Existe separador entre as partes: exige o segundo separador

                intInd = InStr(1 + intInd, InputDate, "/", CompareMethod.Binary)
                ' Com um só separador não existe a possibilidade de sucesso
                If intInd = 0 Then Return String.Empty

            Else

                ' Execute caso o tamanho de Date, sem separadores, seja padrão

                Select Case intLen
                    Case 4
                        ' Data sem separador e sem o dígito zero antes do dia e do mês
                        ' Exemplo: 1 de maio de 2015 => "1515"
                        InputDate = Left(InputDate, 1) & "/" & Mid(InputDate, 2, 1) & "/" & Mid(InputDate, 3)

                    ' Six digits leave a two-digit year: "120515" → "12/05/15".
                    Case 6, 8
                        ' Data sem separador e aceitável
                        ' Exemplo: 12 de dezembro de 2015 => "12122015"
                        InputDate = Left(InputDate, 2) & "/" & Mid(InputDate, 3, 2) & "/" & Mid(InputDate, 5)

                    Case Else
                        ' Caso com padrão irreconhecível
                        Return String.Empty

                End Select

            End If

        End If

        ' IsDate and CDate read the text in the current culture's day and month order.
        If IsDate(InputDate) = False Then

            ' Algo diferente de data

            Return String.Empty

        ElseIf Not IsNothing(MinDate) AndAlso CDate(InputDate) < CDate(MinDate) Then

            ' Data menor que a mínima

            Return String.Empty

        ElseIf Not IsNothing(MaxDate) AndAlso CDate(InputDate) > CDate(MaxDate) Then

            ' Data maior que a máxima

            Return String.Empty

        ElseIf MonthYearFormat Then

            ' Converte e remonta, já validando novamente a data

            ValidateDate = Format(MonthYearToDate(InputDate), gcMonthYearFmt)

        Else

            ' Formata a data para impressão [ou armazenamento] como texto

            ValidateDate = FormatDateTime(CDate(InputDate), DateFormat.ShortDate)

        End If

    End Function

    ''' <summary>
    ''' -135 minutes → "-02:15", 6000 → "100:00", and with NoSeparator 135 → "0215". Any exception,
    ''' such as a negative HoursLen in New String, jumps to Failed and returns Nothing.
    ''' </summary>
    Function MinutesToStrTime(ByVal Minutes As Integer, Optional ByVal HoursLen As Integer = 2,
            Optional ByVal DisplayZeros As Boolean = False, Optional ByVal NoSeparator As Boolean = False) As String

        'Gera um tempo no formato HH:MM, onde HH têm o número de algarismos indicado por HoursLen,
        'a partir de um número de minutos negativo ou positivo, retornando uma string nula
        'se Minutos for zero (e DisplayZeros = False). Com NoSeparator, omite o separador ":"
        'OBS: para só converter um tempo para o formato HH:MM usar TimeToString

        Dim intSinal As Integer
        Dim intHoras As Integer, intMinutos As Integer

        Dim strHoras As String, strMinutos As String
        Dim strFormat As String
        Dim strSeparator As String = Nothing

        On Error GoTo Failed

        If Minutes = 0 And Not DisplayZeros Then Return Nothing

        If NoSeparator = False Then
            strSeparator = ":"
        End If

        ' Testa sinal dos minutos [e converte para valor absoluto]
        intSinal = Math.Sign(Minutes)
        ' Math.Abs(Integer.MinValue) throws OverflowException, which also ends in Failed.
        Minutes = Math.Abs(Minutes)

        ' Separa minutos dados em horas e minutos
        intHoras = Minutes \ 60
        intMinutos = Minutes - intHoras * 60

        ' Monta formatação para horas, sinal
        strFormat = New String("0"c, HoursLen)

        ' Monta o tempo na forma HH:MM
        strHoras = Format(intHoras, strFormat)
        strMinutos = Format(intMinutos, "00")
        MinutesToStrTime = strHoras & strSeparator & strMinutos

        ' Adiciona o sinal
        If intSinal < 0 Then MinutesToStrTime = "-" & MinutesToStrTime

Failed:

    End Function

    Function StrTimeToMinutes(ByRef InputTime As String) As Integer

        ' Calcula o número de minutos correspondente a uma string InputTime, no formato [-]H:MM

        Dim intInd As Integer, intHours As Integer
        Dim intMin As Integer, intSinal As Integer

        On Error GoTo Failed

        intInd = InStr(1, InputTime, ":", CompareMethod.Binary)

        If intInd = 0 Then Exit Function

        ' Determina tempo em horas e minutos
        intHours = CInt(Val(Left(InputTime, intInd - 1)))
        ' Val stops at the first character that is not part of a number, so "1:30:00" reads 30
        ' minutes; minutes are not limited to 0–59, and "1:75" gives 135.
        intMin = CInt(Val(Mid(InputTime, intInd + 1)))

        ' Obtém o sinal do número de horas
        If intHours = 0 Then
            If Left(InputTime, 1) = "-" Then
                intSinal = -1
            Else
                intSinal = 1
            End If
        Else
            intSinal = Math.Sign(intHours)
            intHours = Math.Abs(intHours)
        End If

        StrTimeToMinutes = ((intHours * 60) + intMin) * intSinal

Failed:

    End Function

    ''' <summary>
    ''' 3725 seconds → "01:02:05"; -59 → "-00:00:59".
    ''' </summary>
    Function SecondsToStrTime(ByVal Seconds As Integer, Optional ByVal HoursLen As Integer = 2, Optional ByVal DisplayZeros As Boolean = False) As String

        'Gera um tempo no formato HH:MM:SS, onde HH têm o número de algarismos indicado por HoursLen,
        'a partir de um número de segundos negativo ou positivo, retornando uma string nula
        'se Segundos for zero (e DisplayZeros = False)

        Dim intSinal As Integer
        Dim intHours As Integer, intMinutes As Integer, intSeconds As Integer

        Dim strHoras As String, strMinutos As String, strSegundos As String
        Dim strFormat As String

        On Error GoTo Failed

        If Seconds = 0 And Not DisplayZeros Then Return Nothing

        ' Testa sinal dos segundos [e converte para valor absoluto]
        intSinal = Math.Sign(Seconds)
        Seconds = Math.Abs(Seconds)

        ' Separa segundos em horas:minutos:segundos
        intMinutes = Seconds \ 60
        intHours = intMinutes \ 60
        intMinutes = intMinutes - intHours * 60
        intSeconds = Seconds - (intHours * 60 * 60 + intMinutes * 60)

        ' Monta formatação para horas, sinal
        strFormat = New String("0"c, HoursLen)

        ' Monta o tempo na forma HH:MM:SS
        strHoras = Format(intHours, strFormat)
        strMinutos = Format(intMinutes, "00")
        strSegundos = Format(intSeconds, "00")
        SecondsToStrTime = strHoras & ":" & strMinutos & ":" & strSegundos

        ' Adiciona o sinal
        If intSinal < 0 Then SecondsToStrTime = "-" & SecondsToStrTime

Failed:

    End Function

    Function TimeToMinutes(ByVal InputTime As Date) As Integer

        ' Converte um tempo em formato Date para minutos

        TimeToMinutes = (Hour(InputTime) * 60) + Minute(InputTime)

    End Function

    Function TimeToString(ByVal InputTime As Date, Optional ByVal DisplayZeros As Boolean = False) As String

        ' Gera uma string Time no formato "hh:nn", a partir de uma data em que ela está arraigada,
        ' retornando Nothing (string nula), se Time = gcdtmZero

        On Error GoTo Failed

        If InputTime = gcdtmZero And Not DisplayZeros Then Return Nothing

        TimeToString = FormatDateTime(InputTime, DateFormat.ShortTime)

Failed:

    End Function

    Function ValidateTime(ByVal InputTime As String, Optional ByVal HoursLen As Integer = 2, Optional ByVal DisplayZeros As Boolean = False,
                                   Optional ByVal Is24Hours As Boolean = False) As String

        ' Duas funções em 1!

        ' Valida uma string de entrada, possivelmente com erros de digitação, no formato HHMM ou HH:MM para uma
        ' string no formato HH:MM, se possível, caso contrário, retorna uma string nula

        ' Converte o tempo para o formato especificado por HoursLen, numa string no formato "[-]HHH:NN"

        Dim intSinal As Integer

        Dim intMinutes As Integer, intHours As Integer, intPosSeparador As Integer
        Dim strHours As String
        Dim blnMaxHora As Boolean

        Try
            ValidateTime = Nothing

            ' Empty input with DisplayZeros continues: IsNumeric("") is False, so it ends as
            ' "00:00".
            If (Len(InputTime) = 0) And Not DisplayZeros Then
                Exit Try
            End If

            ' Retira os separadores válidos, substituindo-os por um "." (somente primeiro separador
            ' válido após a hora)

            intPosSeparador = InStr(InputTime, ":")
            If intPosSeparador = 0 Then intPosSeparador = InStr(InputTime, ",")
            ' The Mid assignment replaces only this one character; a later ":" or "," stays and
            ' makes IsNumeric fail.
            If intPosSeparador > 0 Then Mid(InputTime, intPosSeparador, 1) = "."

            ' Se começar pelo separador, adicionar 0 horas

            If InStr(InputTime, ".") = 1 Then InputTime = "0" & InputTime

            If IsNumeric(InputTime) = False Then
                ' Não numérico
                blnMaxHora = True
            End If

            ' Determina parte inteira e parte decimal do tempo dado por InputTime, mantendo o sinal

            Dim dblInputTime As Double, intHoursAndMinutes As Integer
            ' After the separator swap the text is read as a decimal number, so minutes are the
            ' two digits after the point: "8:30" → 8.3 → 830 → 8 h 30 min, and "8:5" → 8.5 → 8 h
            ' 50 min.
            dblInputTime = Val(InputTime)
            intSinal = Math.Sign(dblInputTime)

            ' Separa o tempo decimal (HH.MM) em horas e minutos
            intHoursAndMinutes = CInt(Fix(CDec(Math.Abs(dblInputTime * 100))))
            intHours = intHoursAndMinutes \ 100
            intMinutes = intHoursAndMinutes - (intHours * 100)
            If intMinutes > 59 Then
                ' Inválido
                blnMaxHora = True
            End If

            ' In 24-hour mode 24 is taken as midnight (0), and anything above 24 is invalid.
            If Is24Hours Then
                If intHours > 24 Then
                    ' Inválido
                    blnMaxHora = True
                ElseIf intHours = 24 Then
                    intHours = 0
                End If
            End If

            If blnMaxHora Then
                ' Inválido; normalizar se for o caso de mostrar tempos nulos
                If DisplayZeros Then
                    intHours = 0
                    intMinutes = 0
                Else
                    Exit Try
                End If
            End If

            ' In 24-hour mode 00:00 is a real time and is kept; otherwise a zero duration is empty
            ' unless DisplayZeros.
            If Not Is24Hours Then
                ' Duração nula só é exibida se DisplayZeros = True
                If intHours = 0 And intMinutes = 0 And Not DisplayZeros Then Exit Try
            End If

            ' Constrói tempo no formato string

            Dim strTime, strFmt As String

            ' HoursLen sets the minimum digit count; longer hour values keep all their digits.
            strFmt = New String("0"c, HoursLen)
            strHours = Format(intHours, strFmt)
            If intSinal < 0 Then strHours = "-" & strHours

            strTime = strHours & ":" & Format(intMinutes, "00")

            ValidateTime = strTime

        Catch ex As Exception
            ValidateTime = Nothing

        End Try

    End Function

    ''' <summary>
    ''' Both dates are ByRef and come back normalized by ValidateDate; an empty Fim is accepted as
    ''' an open period.
    ''' </summary>
    Function ConfereDatasPeriodo(ByRef Inicio As String, ByRef Fim As String, Optional ByVal MonthYearFormat As Boolean = False,
                           Optional ByVal MinDate As Object = Nothing, Optional ByVal MaxDate As Object = Nothing) As Boolean

        ' Confere o formato, a validade e a ordenação cronológica de duas fronteiras de um período (datas Inicio e Fim).
        ' Se cumprido, retorna true. Caso contrário, retorna false e pode invalidar Fim

        If Len(Inicio) = 0 Then
            ' With no start, the end is cleared as well.
            Fim = Nothing
            Return False
        End If

        ' Converte data inicial
        Inicio = ValidateDate(Inicio, MonthYearFormat, MinDate, MaxDate)
        If Len(Inicio) = 0 Then Return False

        If Len(Fim) <> 0 Then

            ' Se existir data final, determinar sucesso e ordenação cronológica

            Fim = ValidateDate(Fim, MonthYearFormat, MinDate, MaxDate) ' Converte data final
            ' A Fim that fails validation comes back empty; one earlier than Inicio is set to
            ' Nothing before False is returned.
            If Len(Fim) = 0 Then Return False

            ' Período inválido
            If CDate(Fim) < CDate(Inicio) Then Fim = Nothing : Return False
        End If

        ' Se só existir a data inicial, sucesso imediato
        ConfereDatasPeriodo = True

    End Function

    Function MonthYearToDate(ByRef MonthYear As String) As Date

        ' Converte string "MM/AAAA" para Date. Retorna gcdtmZero se a string não for
        ' uma data válida ou se não for possível convertê-la

        Dim intInd As Integer, shtMonth, shtYear As Short

        On Error GoTo Failed

        ' The text must pass IsDate before "M/yyyy" is split at the first "/": "03/2015" → 1 March
        ' 2015. Text without "/" goes through CDate and keeps its day.
        If Not IsDate(MonthYear) Then Return gcdtmZero

        intInd = InStr(1, MonthYear, "/", CompareMethod.Binary)

        If intInd > 0 Then

            ' Caso seja usado o formato mensal (mm/yyyy) para a data

            shtMonth = CShort(Val(Left(MonthYear, intInd - 1)))
            shtYear = CShort(Val(Mid(MonthYear, intInd + 1)))
            Return DateSerial(shtYear, shtMonth, 1)

        Else

            ' Outro formato de data aceito por CDate

            Return CDate(MonthYear)

        End If

Failed:
        Return gcdtmZero
    End Function

    Function GetAnoMesVal(ByVal InputDate As Date) As Integer

        ' Retorna o anomes em formato inteiro (YYYYMM), calculado com segurança a partir de uma data

        On Error GoTo Failed
        ' Same value as AnoMes, but a conversion error leaves 0.
        GetAnoMesVal = CInt(Val(Format(InputDate, "yyyyMM")))

Failed:

    End Function

    Function TimeToSeconds(ByVal InputTime As Date) As Integer

        ' Converte um tempo em formato Date para segundos

        On Error GoTo Failed
        TimeToSeconds = (Hour(InputTime) * 60 * 60) + (Minute(InputTime) * 60) + Second(InputTime)
    Failed:
    End Function

    Function GetCleanTime(ByVal InputTime As Date) As Date

        ' Retorna um tempo no formato HH:NN:SS, retirando-lhe as datas eventualmente presentes

        GetCleanTime = TimeSerial(Hour(InputTime), Minute(InputTime), Second(InputTime))

    End Function

    Function DecimalToStrTime(ByVal DecimalTime As Decimal, Optional ByVal HoursLen As Integer = 2, Optional ByVal DisplayZeros As Boolean = False) As String

        ' Converte uma duração em horas decimais para string no formato HH:MM,
        ' arredondando para minutos inteiros

        Dim strTime As String

        ' Hours are rounded to two decimals before rounding to minutes: 2.25 → 135 → "02:15";
        ' 0.333 → 0.33 → 19.8 → 20 → "00:20". Math.Round sends midpoints to the even value.
        strTime = MinutesToStrTime(CInt(Math.Round(Math.Round(DecimalTime, 2) * 60)), HoursLen, DisplayZeros)

        DecimalToStrTime = strTime

    End Function

    Function StrTimeToDecimal(ByRef InputTime As String) As Decimal

        ' Converte tempo em formato string, no modelo [-]H:MM, para horas em formato decimal,
        ' arredondado a 2 casas; retorna 0 se falhar

        Dim intMinutes As Integer

        Try
            intMinutes = StrTimeToMinutes(InputTime)
            ' "1:20" → 80 minutes → 1.333 → 1.33; StrTimeToMinutes already returns 0 on its own
            ' errors.
            StrTimeToDecimal = CDec(Math.Round(intMinutes / 60, 2))
        Catch ex As Exception
            StrTimeToDecimal = 0
        End Try

    End Function

    Function DateTimeSerial(ByVal Ano As Short, ByVal Mes As Short, ByVal Dia As Short, ByVal Hora As Short, ByVal Minuto As Short, ByVal Segundo As Short) As Date

        ' Cria uma data e tempo a partir de seus componentes de ano, mês, dia, hora, minutos
        ' e segundos.

        Dim dtmData As Date, dtmTime As Date

        dtmData = DateSerial(Ano, Mes, Dia)
        ' TimeSerial's result falls on the first day of year 1, which ToOADate turns into its bare
        ' day fraction, so dtmTime adds only the time of day (06:00 → 0.25).
        dtmTime = TimeSerial(Hora, Minuto, Segundo)

        ' In OLE Automation dates a negative whole part gives the day while the fraction still
        ' counts forward from midnight, so before gcdtmZero the time must be subtracted:
        ' 29/12/1899 06:00 is -1 - 0.25 = -1.25.
        If dtmData < gcdtmZero Then
            DateTimeSerial = Date.FromOADate(dtmData.ToOADate - dtmTime.ToOADate)
        Else
            DateTimeSerial = Date.FromOADate(dtmData.ToOADate + dtmTime.ToOADate)
        End If

    End Function

    Function JoinDateAndTime(ByVal InputDate As Date, ByVal InputTime As Date) As Date

        ' Junta data e hora em um objeto Date

        JoinDateAndTime = GetCleanDateTime(Date.FromOADate(InputDate.ToOADate + InputTime.ToOADate))

    End Function

    Function GetCleanDateTime(ByVal InputDateTime As Date) As Date

        ' Remonta uma data e hora a partir de seus componentes, descartando frações de segundo
        GetCleanDateTime = DateTimeSerial(Year(InputDateTime), Month(InputDateTime),
                                          Day(InputDateTime), Hour(InputDateTime), Minute(InputDateTime), Second(InputDateTime))

    End Function

    Function GetDateFromDateTime(ByVal InputDateTime As Date) As Date

        ' Extrai a data presente em uma DateTime

        GetDateFromDateTime = DateSerial(Year(InputDateTime), Month(InputDateTime), Day(InputDateTime))

    End Function

    Function GetTimeFromDateTime(ByVal InputDateTime As Date) As Date

        ' Extrai o tempo presente em uma DateTime

        GetTimeFromDateTime = TimeSerial(Hour(InputDateTime), Minute(InputDateTime), Second(InputDateTime))

    End Function

    Public Function MinutosHoraNoturna(ByVal Minutos As Short) As Short

        ' Converte minutos de relógio em minutos de hora noturna
        ' (a hora noturna tem 52 minutos e 30 segundos)

        MinutosHoraNoturna = CShort(Minutos / 52.5 * 60)

    End Function

    ''' <summary>
    ''' Both gcdtmZero and an unset Date (Date.MinValue) count as no date.
    ''' </summary>
    Public Function TemData(ByVal valor As DateTime) As Boolean

        ' Testa se uma data contém um valor de data
        Return valor <> gcdtmZero AndAlso valor > Date.MinValue

    End Function

    ''' <summary>
    ''' With InvariantCulture, dateStr must match dateFormat exactly; null or empty text, a mismatch
    ''' or a null format all give gcdtmZero.
    ''' </summary>
    Public Function ConvStrToDate(dateStr As String, dateFormat As String) As DateTime

        'Converte uma string no formato dateFormat (dateFormat -Standard Date and Time Format Strings-)
        'em uma data. Se falhar, retorna gcdtmZero

        Dim ci As CultureInfo = CultureInfo.InvariantCulture
        If String.IsNullOrEmpty(dateStr) Then
            Return gcdtmZero
        End If
        Try
            Return Date.ParseExact(dateStr, dateFormat, ci)
        Catch ex As Exception
            Return gcdtmZero
        End Try

    End Function

End Module
End Namespace
