Imports DevExpress.XtraEditors.Repository

Namespace Controls

    ''' <summary>Grid editor for an image column (image or image bytes); shows NullText when the cell has no image.</summary>
    Public Class riGraphicsEdit
        Inherits RepositoryItemPictureEdit

        Public Sub New()
            SizeMode = DevExpress.XtraEditors.Controls.PictureSizeMode.Zoom
        End Sub
    End Class

End Namespace
