Imports System.IO

Namespace Global.velvatix.Helper

    ''' <summary>How one page goes into a merged print: which page, its title, subtitle, page range and total, scale.</summary>
    Public Class PrintInfo
        Public Sub New(pageIndex As Integer)
            Pageindex = pageIndex
        End Sub
        Public Property Pageindex As Integer
        Public Property IsBoxed As Boolean
        Public Property Ratio As Single = 1
        Public Property TotalPage As Integer
        Public Property SubTitle As String = String.Empty
        Public Property PageFrom As Integer
        Public Property PageTo As Integer
        Public Property PageTitle As String = String.Empty
    End Class

    ''' <summary>
    ''' Redraws a page image with its title, subtitle and "page x-y / total" line on top, scaled by Ratio; UpdateBrick
    ''' puts the result into a print page.
    ''' </summary>
    Public Class AjaxBrickBuilder
        Private ReadOnly _image As Byte()

        Public Sub New(pageImage As Byte())
            _image = pageImage
        End Sub

        Public Property Ratio As Single = 1
        Public Property TotalPage As Integer
        Public Property SubTitle As String = String.Empty
        Public Property FirstPage As Integer
        Public Property LastPage As Integer
        Public Property PageTitle As String = String.Empty

        Public Function Build() As Byte()
            Using src = Image.FromStream(New MemoryStream(_image))
                Using bmp As New Bitmap(src.Width, src.Height)
                    Using g = Graphics.FromImage(bmp)
                        g.Clear(Color.White)
                        Dim r = Math.Max(0.1F, Ratio)
                        g.DrawImage(src, 0, 40, src.Width * r, (src.Height - 40) * r)
                        Using f As New Font(FontFamily.GenericSansSerif, 10, FontStyle.Bold), f2 As New Font(FontFamily.GenericSansSerif, 8)
                            g.DrawString(PageTitle, f, Brushes.Black, 36, 8)
                            g.DrawString(SubTitle, f2, Brushes.DimGray, 36, 24)
                            If TotalPage > 0 Then g.DrawString(String.Format("{0}-{1} / {2}", FirstPage, LastPage, TotalPage), f2, Brushes.DimGray, src.Width - 120, 8)
                        End Using
                    End Using
                    Using ms As New MemoryStream
                        bmp.Save(ms, Imaging.ImageFormat.Png)
                        Return ms.ToArray()
                    End Using
                End Using
            End Using
        End Function

        ''' <summary>Puts the built image into the page (a print page); other targets have no image to update.</summary>
        Public Sub UpdateBrick(target As Object)
            Dim page = TryCast(target, DevExpress.XtraPrinting.Page)
            If page IsNot Nothing Then page.ImageBytes = Build()
        End Sub
    End Class

End Namespace
