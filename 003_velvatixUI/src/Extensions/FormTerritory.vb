' Persists a form's position and size per layout code as a small XML file and applies it again
' later. SaveMyTerritory writes a territory element with location X/Y and size W/H.
' RestoreMyTerritory reads that same shape back, so element and attribute names must stay in step
' between the two.
Imports System.Xml.Linq
Imports velvatix.Helper
Imports velvatix.Helper.Context

Namespace Extensions
Public Module FormTerritory
    <Runtime.CompilerServices.Extension()>
    Public Sub SaveMyTerritory(ByVal theForm As Control, ByVal layoutCode As String)
        Try

            Dim currRect = New XElement("territory", _
                New XElement("location", New XAttribute("X", theForm.Location.X), New XAttribute("Y", theForm.Location.Y)), _
                New XElement("size", New XAttribute("W", theForm.Size.Width), New XAttribute("H", theForm.Size.Height)))

            Dim xx = currRect.ToString()
            Dim fileName As String = FileRepository.FullLayoutFileName("territory_" + layoutCode)
            ' False overwrites any earlier file for this code.
            My.Computer.FileSystem.WriteAllText(fileName, xx, False)
        Catch ex As Exception
            TextLogger.Log(ex)
        End Try
    End Sub

    <Runtime.CompilerServices.Extension()>
    Public Sub RestoreMyTerritory(ByVal theForm As Control, ByVal layoutCode As String)
        Try
            ' Skipped in debug mode; a missing file leaves the form as it is.
            If velvatixContext.DebugMode Then Exit Sub

            Dim fileName As String = FileRepository.FullLayoutFileName("territory_" + layoutCode)

            If My.Computer.FileSystem.FileExists(fileName) Then
                Dim s = My.Computer.FileSystem.ReadAllText(fileName)
                Dim xel As XElement = XElement.Parse(s)
                Dim xpos As Integer = xel.Descendants("location").@X.ToInteger()
                ' Negative positions are clamped to 0, and the size is held to at least 500 by
                ' 300. For example, a saved X=-8, W=420, H=900 restores to X=0, width 500, height
                ' 900.
                xpos = Math.Max(xpos, 0)
                Dim ypos As Integer = xel.Descendants("location").@Y.ToInteger()
                ypos = Math.Max(ypos, 0)

                theForm.Location = New Point(xpos, ypos)
                theForm.Width = Math.Max(xel.Descendants("size").@W.ToInteger(), 500)
                theForm.Height = Math.Max(xel.Descendants("size").@H.ToInteger(), 300)

            End If
        Catch ex As Exception
            TextLogger.Log(ex)
        End Try
    End Sub

End Module
End Namespace
