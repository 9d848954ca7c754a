Public Class Parser

    ''' <summary>
    ''' Gives the date that pText holds, such as the text of Date.Now that is kept as a version
    ''' value in the registry, or pDefault when pText is Nothing or holds no date.
    ''' </summary>
    Public Shared Function TryParseDate(ByVal pText As String, ByVal pDefault As Date) As Date
        Dim lDate As Date
        If Date.TryParse(pText, lDate) Then
            Return lDate
        End If
        Return pDefault
    End Function

End Class
