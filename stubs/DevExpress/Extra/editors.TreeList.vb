' Stands in for DevExpress.XtraTreeList.TreeList (extra part for the form editors' tree): a click on a cell whose column
' has an editor raises that editor's Click, so a hyperlink action column runs its action.
Namespace DevExpress.XtraTreeList
    Partial Public Class TreeList
        Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
            MyBase.OnMouseClick(e)
            Dim _hit = CalcHitInfo(e.Location)
            If _hit.HitInfoType = HitInfoType.Cell AndAlso _hit.Column IsNot Nothing AndAlso _hit.Column.ColumnEdit IsNot Nothing Then _hit.Column.ColumnEdit.RaiseClick(Me)
        End Sub
    End Class
End Namespace
