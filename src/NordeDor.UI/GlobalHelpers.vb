Namespace Global.NordeDor.ElviLio.Client

    ''' <summary>
    ''' Name helpers for session notebooks and save names.
    ''' </summary>
    Public Module GlobalHelpers

        ''' <summary>
        ''' The default save name of a class session: the month and day, then the class name, e.g.
        ''' "Mar 4 Algebra".
        ''' </summary>
        Public Function DefaultClassName(ByVal className As String) As String
            Dim dateFormat As Globalization.DateTimeFormatInfo = DirectCast(Globalization.DateTimeFormatInfo.CurrentInfo.Clone, Globalization.DateTimeFormatInfo)
            dateFormat.MonthDayPattern = "MMM d"
            Return Now.ToString("m", dateFormat) & " " & className
        End Function

        ''' <summary>
        ''' Removes every character that a file name may not hold.
        ''' </summary>
        Public Function StripInvalidPathChars(ByVal text As String) As String
            If text Is Nothing Then Return text
            Dim invalid As Char() = IO.Path.GetInvalidFileNameChars()
            Return New String(text.Where(Function(c) Array.IndexOf(invalid, c) < 0).ToArray())
        End Function

        ''' <summary>
        ''' Removes every character above the extended ASCII range (code 255).
        ''' </summary>
        Public Function StripNonExtendedAsciiChars(ByVal text As String) As String
            If text Is Nothing Then Return text
            Return New String(text.Where(Function(c) AscW(c) <= 255).ToArray())
        End Function

    End Module

End Namespace
