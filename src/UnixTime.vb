Public Class UnixTime

    '***************************************
    '* Returns a UNIX datamp for a given DateTime
    '* UNIX Timestamps are counted in seconds from Midnight (may be local midnight depending
    '* on the setting specified), January 1, 1970.
    '***************************************
    Public Shared Function GetTimestamp(ByVal FromDateTime As DateTime) As Integer
        ' Unspecified kind, so seconds count on the argument's own clock. Abs makes pre-1970 dates
        ' positive; beyond Int32 range CInt throws.
        Dim dateStart As New DateTime(1970, 1, 1)
        Dim timeSpent As TimeSpan

        'subtract the specified date from the start of the UNIX epoc (starttime)
        timeSpent = FromDateTime.Subtract(dateStart)

        'return the total in seconds
        Return CInt(Math.Abs(timeSpent.TotalSeconds))

    End Function

End Class
