Imports System.Drawing.Imaging
Imports System.Runtime.CompilerServices
Imports DevExpress.XtraLayout

Namespace Extensions
    ''' <summary>Keeps the caption images of a layout control's groups with the layout (as base64 PNG by group name).</summary>
    Public Module LayoutCaptionImages

        ''' <summary>
        ''' Only groups that have a caption image are written, each as a "group" element with the
        ''' group's Name attribute and the PNG as base64 text; groups are taken from lc.Items
        ''' filtered to LayoutGroup.
        ''' </summary>
        <Extension()>
        Public Function SaveLayoutControlGroupCaptionImagesToXML(lc As LayoutControl) As XElement
            Dim x As New XElement("GroupCaptionImages")
            For Each g In lc.Items.OfType(Of LayoutGroup)()
                If g.CaptionImage IsNot Nothing Then x.Add(New XElement("group", New XAttribute("name", g.Name), g.CaptionImage.ToBase64String(ImageFormat.Png)))
            Next
            Return x
        End Function

        ''' <summary>
        ''' Each saved element goes to the first group of the same name. Names the control no longer
        ''' has are skipped, and groups with no element keep their current image.
        ''' </summary>
        <Extension()>
        Public Sub RestoreLayout_GroupCaptionImages(lc As LayoutControl, x As XElement)
            If x Is Nothing Then Return
            For Each e In x.Elements("group")
                Dim g = lc.Items.OfType(Of LayoutGroup)().FirstOrDefault(Function(i) i.Name = CStr(e.@name))
                If g IsNot Nothing Then g.CaptionImage = e.Value.ToImg()
            Next
        End Sub
    End Module
End Namespace
