Imports System.Drawing
Imports System.IO

Namespace BO

    ''' <summary>An image resource of the program (an "images" file of the data folder): code (file name), type, image.</summary>
    Public Class RESInfo
        Public Property Code As String = String.Empty
        Public Property ResourceType As String = "Image"
        Public Property Suspend As String = String.Empty
        Public Property UploadFrom As String = String.Empty

        Public ReadOnly Property ResImage As Image
            Get
                Return ResourceProxy.GetImg(Path.GetFileNameWithoutExtension(Code), Nothing)
            End Get
        End Property

        Public ReadOnly Property IsSavable As Boolean
            Get
                Return Not String.IsNullOrEmpty(Code)
            End Get
        End Property

        ''' <summary>Keeps the suspension mark beside the image ("&lt;code&gt;.suspended").</summary>
        Public Sub Save()
            Dim mark = Path.Combine(ImagesFolder(), Code & ".suspended")
            If Suspend = "S" Then
                File.WriteAllText(mark, "S")
            ElseIf File.Exists(mark) Then
                File.Delete(mark)
            End If
        End Sub

        Friend Shared Function ImagesFolder() As String
            Dim f = Path.Combine(StoreSettings.DataFolder, "images")
            Directory.CreateDirectory(f)
            Return f
        End Function
    End Class

    ''' <summary>The image resources in the images folder (and the map shapes in the shapes folder).</summary>
    Public NotInheritable Class RESInfoList
        Private Shared _cache As List(Of RESInfo)

        Private Sub New()
        End Sub

        Public Shared Function GetRESInfoList() As List(Of RESInfo)
            If _cache Is Nothing Then
                Dim l As New List(Of RESInfo)
                For Each f In Directory.GetFiles(RESInfo.ImagesFolder()).Where(Function(x) Not x.EndsWith(".suspended"))
                    Dim code = Path.GetFileName(f)
                    l.Add(New RESInfo With {.Code = code, .Suspend = If(File.Exists(f & ".suspended"), "S", "")})
                Next
                For Each f In Directory.GetFiles(ShapeRepository.ShapesFolder())
                    l.Add(New RESInfo With {.Code = Path.GetFileName(f), .ResourceType = "Shape"})
                Next
                _cache = l
            End If
            Return _cache
        End Function

        Public Shared Sub InvalidateCache()
            _cache = Nothing
        End Sub
    End Class

    ''' <summary>Removes resources.</summary>
    Public NotInheritable Class RES
        Private Sub New()
        End Sub

        ''' <summary>The resource of that code (with its suspension mark); Nothing when there is no such file.</summary>
        Public Shared Function GetRES(pType As String, pCode As String) As RESInfo
            Return RESInfoList.GetRESInfoList().FirstOrDefault(Function(r) r.Code = pCode)
        End Function

        Public Shared Sub DeleteRES(pType As String, pCode As String)
            Dim f = Path.Combine(RESInfo.ImagesFolder(), pCode)
            If File.Exists(f) Then File.Delete(f)
            RESInfoList.InvalidateCache()
        End Sub
    End Class

    ''' <summary>Map shape files (.shp and their .dbf data) kept in the shapes folder of the data folder.</summary>
    Public NotInheritable Class ShapeRepository
        Private Sub New()
        End Sub

        Friend Shared Function ShapesFolder() As String
            Dim f = Path.Combine(StoreSettings.DataFolder, "shapes")
            Directory.CreateDirectory(f)
            Return f
        End Function

        Public Shared Sub UploadShape(pName As String, pBytes As Byte())
            File.WriteAllBytes(Path.Combine(ShapesFolder(), Path.GetFileName(pName)), pBytes)
            RESInfoList.InvalidateCache()
        End Sub

        ''' <summary>The bytes of the shape file (name.shp); Nothing when missing.</summary>
        Public Shared Function GetShape(pName As String) As Byte()
            Dim f = Path.Combine(ShapesFolder(), Path.ChangeExtension(Path.GetFileName(pName), ".shp"))
            Return If(File.Exists(f), File.ReadAllBytes(f), Nothing)
        End Function

        ''' <summary>The bytes of the shape's attribute data (name.dbf); Nothing when missing.</summary>
        Public Shared Function GetShapeData(pName As String) As Byte()
            Dim f = Path.Combine(ShapesFolder(), Path.ChangeExtension(Path.GetFileName(pName), ".dbf"))
            Return If(File.Exists(f), File.ReadAllBytes(f), Nothing)
        End Function

        Public Shared Sub DeleteShape(pName As String)
            Dim f = Path.Combine(ShapesFolder(), Path.GetFileName(pName))
            If File.Exists(f) Then File.Delete(f)
            RESInfoList.InvalidateCache()
        End Sub
    End Class

End Namespace

Namespace BO.Apps
    ''' <summary>Stores images into the program's images folder (as PNG under the given name).</summary>
    Public NotInheritable Class ResourceRepository
        Private Sub New()
        End Sub

        Public Shared Sub UploadImage(pName As String, pImage As Image)
            If pImage Is Nothing OrElse String.IsNullOrEmpty(pName) Then Return
            Dim f = Path.Combine(RESInfo.ImagesFolder(), Path.GetFileNameWithoutExtension(pName) & ".png")
            Using bmp As New Bitmap(pImage)
                bmp.Save(f, Imaging.ImageFormat.Png)
            End Using
            RESInfoList.InvalidateCache()
        End Sub
    End Class
End Namespace
