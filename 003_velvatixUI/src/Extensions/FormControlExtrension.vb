' Control helpers for forms: locating an ancestor of a given type, and reflecting a CellInfo's
' state on a control by hiding its layout item or setting a validation error. The other helpers,
' and the workbook output code, rely on GetParent for their lookups.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraLayout
Imports DevExpress.XtraLayout.Utils
Imports velvatix.BO
Imports velvatix.BO.Forms
Imports CellInfo = velvatix.BO.Forms.CellInfo
Imports ValidationError = velvatix.BO.Forms.CellErrorState

Namespace Extensions
Partial Public Module FormControlExtrension
    ''' <summary>
    ''' Walks up the Parent chain and returns the first control of type T, counting ctr itself. For
    ''' example, an editor inside a LayoutControl inside a UCBase yields that UCBase. Returns
    ''' Nothing when ctr is Nothing or no ancestor matches.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetParent(Of T As System.Windows.Forms.Control)(ByVal ctr As System.Windows.Forms.Control) As T
        If ctr Is Nothing Then Return Nothing
        If TypeOf ctr Is T Then Return DirectCast(ctr, T)
        If ctr.Parent Is Nothing Then Return Nothing
        Dim result = TryCast(ctr.Parent, T)
        If result IsNot Nothing Then Return result
        Return GetParent(Of T)(ctr.Parent)
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Sub SetVisibilityBaseOnConditionalFormat(ByVal ctr As System.Windows.Forms.Control, ByVal info As CellInfo)

        If info Is Nothing Then Exit Sub

        ' Acts only when the control sits directly in a LayoutControl; otherwise visibility is
        ' left alone.
        Dim lc As LayoutControl = TryCast(ctr.Parent, LayoutControl)
        If lc IsNot Nothing Then
            Dim lci As LayoutControlItem = lc.GetItemByControl(ctr)
            If lci IsNot Nothing Then
                If info.HavingNewConditionalFormat AndAlso (Not info.IsReadonly) Then
                    ' An editable cell whose new conditional format gives equal back and fore
                    ' colours is hidden. Every other case forces the item visible, undoing an
                    ' earlier hide.
                    If info.BackColor = info.ForeColor Then
                        ' invisible/hidden
                        lci.Visibility = LayoutVisibility.Never
                    Else
                        lci.Visibility = LayoutVisibility.Always
                    End If
                Else
                    lci.Visibility = LayoutVisibility.Always
                End If
            End If

        End If
    End Sub

    <System.Runtime.CompilerServices.Extension()>
    Public Sub ShowValidationIcon(ByVal ctr As System.Windows.Forms.Control, ByVal info As CellInfo)
        Dim uf As velvatix.UI.Forms.UserForm = GetParent(Of velvatix.UI.Forms.UserForm)(ctr)
        ' Without a UserForm ancestor nothing happens. An empty string clears a previously set
        ' error.
        If uf IsNot Nothing AndAlso (Not info.IsValid) Then
            uf.DxErrorProvider1.SetError(ctr, info.GetCellErrorMessage)
        ElseIf uf IsNot Nothing Then
            uf.DxErrorProvider1.SetError(ctr, String.Empty)
        End If
    End Sub

End Module
End Namespace
