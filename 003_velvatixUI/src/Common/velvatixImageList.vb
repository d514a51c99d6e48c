''' <summary>
''' Small status images for image-combo grid columns: one image list per list name, filled from the resources
''' "&lt;name&gt;_&lt;index&gt;" (index 0, 1, 2 ... until one is missing), or the shared status icons when none.
''' </summary>
Public NotInheritable Class velvatixImageList
    Private Shared ReadOnly _lists As New Dictionary(Of String, ImageList)(StringComparer.OrdinalIgnoreCase)

    Private Sub New()
    End Sub

    Public Shared Function GetStatusImageList(name As String) As ImageList
        Dim list As ImageList = Nothing
        If _lists.TryGetValue(If(name, ""), list) Then Return list
        list = New ImageList With {.ColorDepth = ColorDepth.Depth32Bit, .ImageSize = New Size(16, 16)}
        Dim i = 0
        Do
            Dim img = velvatix.BO.ResourceProxy.GetImg(String.Format("{0}_{1}", name, i), Nothing)
            If img Is Nothing Then Exit Do
            list.Images.Add(img)
            i += 1
        Loop
        If list.Images.Count = 0 Then
            For Each s In {"miniGreen", "miniProgress", "miniCancel", "miniDone"}
                Dim img = velvatix.BO.ResourceProxy.GetImg(s, Nothing)
                If img IsNot Nothing Then list.Images.Add(img)
            Next
        End If
        _lists(If(name, "")) = list
        Return list
    End Function
End Class
