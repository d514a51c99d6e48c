Imports System.Globalization
Imports System.Runtime.CompilerServices

Public Module DateExtensions

    ''' <summary>The date as sortable text (yyyy-MM-ddTHH:mm:ss): compared as text, it sorts as the dates do.</summary>
    <Extension()>
    Public Function ToSunDate(pDate As Date) As String
        Return pDate.ToString("s", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>The accounting period of the date as SmartPeriod writes it: "003/2024" for a day in March 2024.</summary>
    <Extension()>
    Public Function ToSunPeriod(pDate As Date) As String
        Return SmartPeriod.OfDate(pDate).Text
    End Function

End Module
