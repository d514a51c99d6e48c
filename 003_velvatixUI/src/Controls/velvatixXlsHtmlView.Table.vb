Imports System.Text.RegularExpressions

Namespace Controls
    ''' <summary>
    ''' Shows a report page (the HTML table Xls2Htm writes) where the WebBrowser has no engine to show it (Mono): one grid
    ''' row per table row, anchors as links; a click on a link hands its address to the page's navigation handler.
    ''' </summary>
    Friend Class XlsHtmlTableView
        Inherits DataGridView

        Private ReadOnly _navigate As Action(Of Uri)

        ''' <summary>True where the WebBrowser cannot show pages (Mono has no browser engine).</summary>
        Friend Shared ReadOnly Property Needed As Boolean
            Get
                Return Type.GetType("Mono.Runtime") IsNot Nothing
            End Get
        End Property

        ''' <summary>Puts a table view over the browser (same parent, same place) and shows the page in it.</summary>
        Friend Shared Sub ShowOver(pBrowser As WebBrowser, pHtml As String, pNavigate As Action(Of Uri))
            Dim _view = pBrowser.Parent.Controls.OfType(Of XlsHtmlTableView)().FirstOrDefault()
            If _view Is Nothing Then
                _view = New XlsHtmlTableView(pNavigate) With {.Dock = pBrowser.Dock, .Bounds = pBrowser.Bounds, .ContextMenuStrip = pBrowser.ContextMenuStrip}
                pBrowser.Parent.Controls.Add(_view)
                _view.BringToFront()
            End If
            _view.ShowHtml(pHtml)
        End Sub

        Public Sub New(pNavigate As Action(Of Uri))
            _navigate = pNavigate
            Me.ReadOnly = True
            AllowUserToAddRows = False
            AllowUserToDeleteRows = False
            RowHeadersVisible = False
            ColumnHeadersVisible = False
            AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
            BackgroundColor = SystemColors.Window
            BorderStyle = BorderStyle.None
        End Sub

        Friend Sub ShowHtml(pHtml As String)
            Rows.Clear()
            Columns.Clear()
            Dim _rows = Regex.Matches(pHtml, "<tr>(.*?)</tr>", RegexOptions.Singleline Or RegexOptions.IgnoreCase).Cast(Of Match)().
                Select(Function(r) Regex.Matches(r.Groups(1).Value, "<td>(.*?)</td>", RegexOptions.Singleline Or RegexOptions.IgnoreCase).Cast(Of Match)().Select(Function(c) c.Groups(1).Value).ToList()).ToList()
            Dim _n = If(_rows.Count = 0, 0, _rows.Max(Function(r) r.Count))
            For _c = 1 To _n
                Columns.Add(New DataGridViewTextBoxColumn With {.SortMode = DataGridViewColumnSortMode.NotSortable})
            Next
            For Each _cells In _rows
                Dim _row = Rows(Rows.Add())
                For _c = 0 To _cells.Count - 1
                    Dim _a = Regex.Match(_cells(_c), "<a href=""([^""]*)"">(.*?)</a>", RegexOptions.Singleline)
                    If _a.Success Then
                        _row.Cells(_c) = New DataGridViewLinkCell With {.Value = Net.WebUtility.HtmlDecode(_a.Groups(2).Value), .Tag = Net.WebUtility.HtmlDecode(_a.Groups(1).Value)}
                    Else
                        _row.Cells(_c).Value = Net.WebUtility.HtmlDecode(Regex.Replace(_cells(_c), "<[^>]+>", ""))
                    End If
                Next
            Next
        End Sub

        Protected Overrides Sub OnCellContentClick(e As DataGridViewCellEventArgs)
            MyBase.OnCellContentClick(e)
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
            Dim _href = TryCast(Rows(e.RowIndex).Cells(e.ColumnIndex).Tag, String)
            Dim _uri As Uri = Nothing
            If Not String.IsNullOrEmpty(_href) AndAlso Uri.TryCreate(_href, UriKind.Absolute, _uri) Then _navigate(_uri)
        End Sub
    End Class
End Namespace
