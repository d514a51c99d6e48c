' Stands in for DevExpress.XtraEditors.Popup.PopupSearchLookUpEditForm (extra part for the form editors' combo): rows given
' as plain objects (an Object() of items) show their items' fields, as the lookup's columns are the items' fields.
Namespace DevExpress.XtraEditors.Popup
    Partial Public Class PopupSearchLookUpEditForm
        Protected Overrides Sub OnLoad(e As EventArgs)
            For Each grid In Controls.OfType(Of DataGridView)()
                Dim items = TryCast(grid.DataSource, IEnumerable)
                Dim first = items?.Cast(Of Object)().FirstOrDefault(Function(i) i IsNot Nothing)
                If first Is Nothing OrElse grid.Columns.Count > 0 OrElse TypeOf items Is System.ComponentModel.ITypedList Then Continue For
                Dim typed = CType(Activator.CreateInstance(GetType(List(Of )).MakeGenericType(first.GetType())), IList)
                For Each i In items
                    If first.GetType().IsInstanceOfType(i) Then typed.Add(i)
                Next
                grid.DataSource = typed
            Next
            MyBase.OnLoad(e)
        End Sub
    End Class
End Namespace
