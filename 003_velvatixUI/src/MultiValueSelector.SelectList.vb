Imports velvatix.Helper

Partial Public Class MultiValueSelector

    ''' <summary>
    ''' Lets the user tick items of the list named by listCode (a link source code); returns the ticked items
    ''' (or the focused one), Nothing when cancelled or when the code names no list.
    ''' </summary>
    Public Shared Function SelectList(ByVal listCode As String, Optional ByVal prompt As String = "", Optional ByVal oldValues As String = "",
                                      Optional ByVal filters As Dictionary(Of String, String) = Nothing, Optional ByVal Shortcommand As String = "") As List(Of Object)
        Dim infoList = TryCast(velvatix.BO.LinkSources.DetectInfoListBySourceCode(listCode), IEnumerable)
        If infoList Is Nothing Then Return Nothing
        If String.IsNullOrEmpty(Shortcommand) Then Shortcommand = ValueSelector.DetectPartCommand(infoList)
        infoList = velvatix.BO.LinkSources.FilterInfoList(infoList, filters)
        Using sl As New MultiValueSelector
            sl._list = infoList
            sl.Text = If(String.IsNullOrEmpty(prompt), SatResourceProxy.ResStr(listCode), prompt)
            sl.InfoListShortCommand = Shortcommand
            sl.oldValue = oldValues
            If sl.ShowDialog() <> DialogResult.OK Then Return Nothing
            Dim rows = sl.GridView1.GetSelectedRows().Where(Function(h) h >= 0).Select(Function(h) sl.GridView1.GetRow(h)).ToList()
            If rows.Count = 0 AndAlso sl.GridView1.GetFocusedRow() IsNot Nothing Then rows.Add(sl.GridView1.GetFocusedRow())
            Return rows
        End Using
    End Function

End Class
