' velvatix.BO Apps: ADATInfoList, the stored application-data entries (table "ADAT"), read once and cached.

Namespace BO.Apps

    Partial Public Class ADATInfoList
        Inherits List(Of ADATInfo)

        Private Shared _cache As ADATInfoList
        Private Shared _cacheFolder As String

        Public Sub New()
        End Sub

        ''' <summary>All entries, by line number; read again after InvalidateCache or when the data folder changes.</summary>
        Public Shared Function GetADATInfoList() As ADATInfoList
            If _cache Is Nothing OrElse _cacheFolder <> StoreSettings.DataFolder Then
                Dim _list As New ADATInfoList
                For Each _r As DataRow In ADAT.LoadTable().Rows
                    _list.Add(ADATInfo.FromRow(_r))
                Next
                _list.Sort(Function(a, b) a.LineNo.CompareTo(b.LineNo))
                _cache = _list
                _cacheFolder = StoreSettings.DataFolder
            End If
            Return _cache
        End Function

        ''' <summary>The entry with that line number, or Nothing.</summary>
        Public Shared Function GetADATInfo(pLineNo As Integer) As ADATInfo
            Return GetADATInfoList().FirstOrDefault(Function(i) i.LineNo = pLineNo)
        End Function

        Public Shared Sub InvalidateCache()
            _cache = Nothing
        End Sub
    End Class

End Namespace
