Imports System.Globalization
Imports System.Runtime.CompilerServices

Public Module DateExtensions

    ''' <summary>The date as sortable text (yyyy-MM-ddTHH:mm:ss): compared as text, it sorts as the dates do.</summary>
    <Extension()>
    Public Function ToSunDate(pDate As Date) As String
        Return pDate.ToString("s", CultureInfo.InvariantCulture)
    End Function

End Module
