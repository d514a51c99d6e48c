' Turns a DevExpress AppearanceObject into an XML string and rebuilds one from such a string.
' Font, colors, image and text options are written as child elements. A label appearance also gets
' ImageAlign and HoverImage elements. The two restore functions read the same element names, and
' the label version also reads the two label elements. If parsing fails they return Nothing. If a
' later step fails, they return the object filled in up to that point, and the error is logged.
Imports DevExpress.Utils
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraLayout
Imports DevExpress.XtraNavBar
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraVerticalGrid
Imports velvatix.BO
Imports velvatix.Helper
Imports System.Drawing.Imaging
Imports DevExpress.XtraScheduler
Imports velvatix.UI.Extensions

Namespace Extensions
Module AppearanceExtensions
    ''' <summary>
    ''' Save current AppearanceObject to an XML string
    ''' </summary>
    ''' <param name="pView">AppearanceObject</param>
    ''' <param name="controlID">ID to identify child control</param>
    ''' <returns>XML string</returns>
    <System.Runtime.CompilerServices.Extension()>
    Public Function SaveAppearanceToString(pView As AppearanceObject, controlID As String) As String
        ' A missing appearance yields an empty string, which both restore functions turn back into
        ' Nothing.
        If pView IsNot Nothing Then
            ' The id attribute records which child control the appearance belongs to. Neither
            ' restore function reads it.
            Dim xRoot As XElement = <Appearance id=<%= controlID %>/>

            With pView
                xRoot.Add(<Font><%= .GetFont.ToText %></Font>)
                ' ColorTranslator.ToHtml writes a name for named colors and #RRGGBB otherwise, and
                ' FromHtml accepts both forms. An empty color gives an empty string, which
                ' FromHtml turns back into Color.Empty.
                xRoot.Add(<BackColor><%= System.Drawing.ColorTranslator.ToHtml(pView.BackColor) %></BackColor>)
                xRoot.Add(<ForeColor><%= System.Drawing.ColorTranslator.ToHtml(pView.ForeColor) %></ForeColor>)

                xRoot.Add(<Image><%= .Image.ToBase64String(ImageFormat.Png) %></Image>)

                ' Enum values are stored as integers, so restoring maps them back by number rather
                ' than by name.
                xRoot.Add(<HAlignment><%= CInt(.TextOptions.HAlignment) %></HAlignment>)
                xRoot.Add(<VAlignment><%= CInt(.TextOptions.VAlignment) %></VAlignment>)
                xRoot.Add(<WordWrap><%= CInt(.TextOptions.WordWrap) %></WordWrap>)
                xRoot.Add(<Trimming><%= CInt(.TextOptions.Trimming) %></Trimming>)

                ' Only label appearances carry these two elements. SetElementValue adds each one
                ' under the root.
                Dim vLabelAppearance As LabelControlAppearanceObject = TryCast(pView, LabelControlAppearanceObject)
                If vLabelAppearance IsNot Nothing Then
                    xRoot.SetElementValue("ImageAlign", CInt(vLabelAppearance.ImageAlign))
                    xRoot.SetElementValue("HoverImage", vLabelAppearance.HoverImage.ToBase64String(ImageFormat.Png))
                End If
            End With

            Return xRoot.ToString

        Else
            Return String.Empty
        End If
    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function RestoreAppearance(pLayoutString As String) As AppearanceObject
        If String.IsNullOrWhiteSpace(pLayoutString) Then Return Nothing
        Dim vLayout As XElement
        Dim vTempCol As Color

        Dim pAppearance As AppearanceObject = Nothing
        Try
            ' A parse error jumps to the catch before the object is created, so the function
            ' returns Nothing.
            vLayout = XElement.Parse(pLayoutString)

            pAppearance = New AppearanceObject()

            With pAppearance
                ' The descendant axis takes the first <Font> anywhere in the tree. The Nothing
                ' check keeps the default font when no usable font comes back.
                Dim vFont As Font = vLayout...<Font>.Value.ToFont
                If vFont IsNot Nothing Then .Font = vFont

                vTempCol = ColorTranslator.FromHtml(vLayout...<BackColor>.Value)
                ' An empty color, as written for an unset color, leaves the default in place
                ' instead of overwriting it.
                If Not vTempCol.IsEmpty Then .BackColor = vTempCol

                vTempCol = ColorTranslator.FromHtml(vLayout...<ForeColor>.Value)
                If Not vTempCol.IsEmpty Then .ForeColor = vTempCol

                .Image = vLayout...<Image>.Value.Nz(String.Empty).ToImg

                ' A missing element becomes 0, which is assigned as the enum member numbered 0.
                .TextOptions.HAlignment = vLayout...<HAlignment>.Value.Nz(0).ToInteger
                .TextOptions.VAlignment = vLayout...<VAlignment>.Value.Nz(0).ToInteger
                .TextOptions.WordWrap = vLayout...<WordWrap>.Value.Nz(0).ToInteger
                .TextOptions.Trimming = vLayout...<Trimming>.Value.Nz(0).ToInteger
            End With

        Catch ex As Exception
            TextLogger.Log(ex)
        End Try

        Return pAppearance
    End Function
    'Ext restore function
    <System.Runtime.CompilerServices.Extension()>
    Public Function RestoreAppearanceLabelControl(pLayoutString As String) As LabelControlAppearanceObject
        If String.IsNullOrWhiteSpace(pLayoutString) Then Return Nothing
        Dim vLayout As XElement
        Dim vTempCol As Color

        Dim pAppearance As LabelControlAppearanceObject = Nothing
        Try
            vLayout = XElement.Parse(pLayoutString)

            pAppearance = New LabelControlAppearanceObject()

            With pAppearance
                Dim vFont As Font = vLayout...<Font>.Value.ToFont
                If vFont IsNot Nothing Then .Font = vFont

                vTempCol = ColorTranslator.FromHtml(vLayout...<BackColor>.Value)
                If Not vTempCol.IsEmpty Then .BackColor = vTempCol

                vTempCol = ColorTranslator.FromHtml(vLayout...<ForeColor>.Value)
                If Not vTempCol.IsEmpty Then .ForeColor = vTempCol

                .Image = vLayout...<Image>.Value.Nz(String.Empty).ToImg

                .TextOptions.HAlignment = vLayout...<HAlignment>.Value.Nz(0).ToInteger
                .TextOptions.VAlignment = vLayout...<VAlignment>.Value.Nz(0).ToInteger
                .TextOptions.WordWrap = vLayout...<WordWrap>.Value.Nz(0).ToInteger
                .TextOptions.Trimming = vLayout...<Trimming>.Value.Nz(0).ToInteger

                .ImageAlign = vLayout...<ImageAlign>.Value.Nz(0).ToInteger
                .HoverImage = vLayout...<HoverImage>.Value.Nz(String.Empty).ToImg
            End With

        Catch ex As Exception
            TextLogger.Log(ex)
        End Try

        Return pAppearance
    End Function
End Module
End Namespace
