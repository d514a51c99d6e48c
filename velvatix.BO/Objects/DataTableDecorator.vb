' velvatix.BO core: DataTableDecorator, image columns for the card views.
Imports System.Drawing

Namespace BO

    ''' <summary>Decorates tables for display.</summary>
    Partial Public Class DataTableDecorator

        Public Sub New()
        End Sub

        ''' <summary>
        ''' A copy of the table where each text column whose name matches the pattern holds images instead: the image a cell
        ''' names (a file path, or an image name of ResourceProxy), or none. Other columns are copied as they are.
        ''' </summary>
        Public Shared Function AddImageColumns(pTable As DataTable, pColumnPattern As String) As DataTable
            If pTable Is Nothing Then Return Nothing
            Dim cols = pTable.Columns.Cast(Of DataColumn)().Where(Function(c) c.DataType Is GetType(String) AndAlso System.Text.RegularExpressions.Regex.IsMatch(c.ColumnName, pColumnPattern, System.Text.RegularExpressions.RegexOptions.IgnoreCase)).Select(Function(c) c.Ordinal).ToList()
            If cols.Count = 0 Then Return pTable
            Dim res = pTable.Clone()
            For Each i In cols
                res.Columns(i).DataType = GetType(Image)
            Next
            For Each r As DataRow In pTable.Rows
                Dim vals = r.ItemArray
                For Each i In cols
                    vals(i) = If(CObj(LoadImage(Convert.ToString(vals(i)))), DBNull.Value)
                Next
                res.Rows.Add(vals)
            Next
            Return res
        End Function

        Private Shared Function LoadImage(pName As String) As Image
            If String.IsNullOrWhiteSpace(pName) Then Return Nothing
            If IO.File.Exists(pName) Then
                Using fs = IO.File.OpenRead(pName)
                    Return New Bitmap(Image.FromStream(fs))
                End Using
            End If
            Return ResourceProxy.GetImg(IO.Path.GetFileNameWithoutExtension(pName))
        End Function
    End Class

End Namespace
