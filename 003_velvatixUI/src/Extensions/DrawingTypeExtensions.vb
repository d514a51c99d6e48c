' Converts Point and Size values to small XML forms and back. Points go to an XElement with X and
' Y attributes; sizes go to a string with width and height attributes. Missing attributes are read
' as 0, and empty or unparseable size strings give an empty Size.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports velvatix.Helper
Imports System.Runtime.CompilerServices

Namespace Extensions
    Public Module DrawingTypeExtensions
        <Extension()>
        Public Function SavePointToXML(pPoint As Point) As XElement
            With pPoint
                Dim vRoot As XElement = <point X=<%= .X %> Y=<%= .Y %>></point>
                Return vRoot
            End With
        End Function

        ''' <summary>
        ''' Reads the first child node of the element it receives, so the point element must be
        ''' wrapped in a parent. A parent with no child node fails on the attribute read.
        ''' </summary>
        <Extension()>
        Public Function RestorePointFromXML(pPoint As XElement) As Point
            ' Point is a structure, so Nothing here returns the default point (0,0).
            If (pPoint Is Nothing) Then Return Nothing
            pPoint = pPoint.FirstNode
            Dim vPoint As New Point
            With vPoint
                .X = CInt(DNz(pPoint.@X, 0))
                .Y = CInt(DNz(pPoint.@Y, 0))
            End With
            Return vPoint
        End Function
        ''' <summary>
        ''' Lưu size thành string
        ''' </summary>
        <Extension()>
        Public Function SaveSizeToString(psize As Size) As String
            ' Example: Size(800, 600) gives <size width="800" height="600" />.
            Dim vRoot As XElement = <size width=<%= psize.Width %> height=<%= psize.Height %>></size>
            Return vRoot.ToString()
        End Function

        ''' <summary>
        ''' Restore size từ string
        ''' </summary>
        <Extension()>
        Public Function RestoreSizeFromString(psize As String) As Size
            ' Empty input and parse errors both give Size(0,0), so callers cannot tell a missing
            ' value from a broken one.
            If String.IsNullOrEmpty(psize) Then Return New Size()

            Try
                Dim sizeXml As XElement = XElement.Parse(psize)
                Return New Size() With { _
                    .Width = CInt(DNz(sizeXml.@width, 0)), _
                    .Height = CInt(DNz(sizeXml.@height, 0)) _
                    }
            Catch
                Return New Size()
            End Try
        End Function
    End Module
End Namespace
