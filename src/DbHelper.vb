' Turns values into SQL literal text: dates as quoted year-month-day strings, booleans as 1 or 0,
' and strings wrapped in apostrophes with any embedded apostrophe doubled.
Namespace Validate
Module DbHelper

#Region " Private Constants "
    Private Const mcApost As String = "'"
    Private Const mcApostDup As String = "''"
    ''' <summary>
    ''' The apostrophes are part of both formats, so callers must not add their own quotes; the time
    ''' part uses the 24-hour Hour and drops fractions of a second.
    ''' </summary>
    Private Const mcDtFormat As String = "'{0:0000}-{1:00}-{2:00}'"
    Private Const mcDtTmFormat As String = "'{0:0000}-{1:00}-{2:00} {3:00}:{4:00}:{5:00}'"
#End Region

#Region " General Functions "
    Public Function DateToDbString(ByVal inputDate As Date) As String
        Return String.Format(mcDtFormat, inputDate.Year, inputDate.Month, inputDate.Day)
    End Function

    Public Function DateTimeToDbString(ByVal inputDateTime As Date) As String
        Return String.Format(mcDtTmFormat, inputDateTime.Year, _
                    inputDateTime.Month, inputDateTime.Day, _
                    inputDateTime.Hour, inputDateTime.Minute, _
                    inputDateTime.Second)
    End Function

    Public Function BooleanToDbString(ByVal InputValue As Boolean) As String
        If InputValue Then
            Return "1"
        End If
        Return "0"
    End Function

    ''' <summary>
    ''' Both branches wrap the text in apostrophes, and the InStr test only skips the Replace when
    ''' there is nothing to double, so it's becomes 'it''s'; the ByRef argument itself is not
    ''' modified.
    ''' </summary>
    Public Function FormatDbString(ByRef inputString As String) As String
        If InStr(1, inputString, mcApost) Then
            Return mcApost & Replace(inputString, mcApost, mcApostDup) & mcApost
        End If
        Return mcApost & inputString & mcApost
    End Function

#End Region

End Module

End Namespace
