''' <summary>
''' Builds two parallel five-entry arrays of date patterns, regular expressions and .NET date format
''' strings, where the same index means the same layout: day-month-year with slash, backslash or
''' dash, then year-month-day with dash or backslash. Both fields stay Nothing until Initiate runs.
''' </summary>
Friend Module ConditionDateFormat
    Public RegExpDateFormats As String()

    Friend DateFormats As String()

    Friend Sub Initiate()
        RegExpDateFormats = CompileRegExpDateFortmats()
        DateFormats = CompileDateFormats()
    End Sub

   
    Public Function CompileDateFormats() As String()
        Return CompileDateFormats("dd", "MM", "yyyy")
    End Function

    Friend Function CompileRegExpDateFortmats() As String()
        Dim days As String = "(0[1-9]|[12][0-9]|3[01])"
        Dim month As String = "(0[1-9]|1[012])"
        ' Accepts years 1900 to 2199, months 01 to 12 and days 01 to 31 whatever the month; no
        ' anchors are added, so a pattern can match inside longer text.
        Dim year As String = "(19|20|21)\d\d"
        ' Brackets make each separator a character class such as [/], and [\\] matches a single
        ' backslash.
        Return CompileDateFormats(days, month, year, "[", "]", "\\")
    End Function

    Private Function CompileDateFormats( _
            ByVal day As String, _
            ByVal month As String, _
            ByVal year As String, _
            Optional ByVal br1 As String = "", _
            Optional ByVal br2 As String = "", _
            Optional ByVal backSlash As String = "\\") As String()
        Dim formats(4) As String
        formats(0) = day & br1 & "/" & br2 & month & br1 & "/" & br2 & year
        formats(1) = day & br1 & backSlash & br2 & month & br1 & backSlash & br2 & year
        formats(2) = day & br1 & "-" & br2 & month & br1 & "-" & br2 & year
        formats(3) = year & br1 & "-" & br2 & month & br1 & "-" & br2 & day
        formats(4) = year & br1 & backSlash & br2 & month & br1 & backSlash & br2 & day
        CompileDateFormats = formats
    End Function

    
End Module
