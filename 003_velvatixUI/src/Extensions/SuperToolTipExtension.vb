' Converts a DevExpress SuperToolTip to an XML string and rebuilds it from that string. Saving
' writes a <supertool> root that carries MaxWidth, with one <tti> element per item, tagged by a
' type attribute of title, body or seperator. Text, image, image distance, font and the HTML flag
' are stored as child elements. Restoring reads these same names through DeSerializeTooltipItem,
' so the attribute values, including the spelling seperator, must stay identical on both sides.
Imports DevExpress.Utils
Imports DevExpress.Utils.Menu
Imports velvatix.Helper
Imports velvatix.BO
Imports System.Xml.Linq

Namespace Extensions
  Friend Module SuperToolTipExtension
    <System.Runtime.CompilerServices.Extension()>
    Public Function SaveToolTipToString(stool As SuperToolTip) As String
      If stool Is Nothing Then Return String.Empty
      ' Saving seriallized XMLDocument as a string
      Dim toolsRoot = <supertool MaxWidth=<%= stool.MaxWidth %>></supertool>
      Dim toolList = toolsRoot
      ' Item types other than the three handled give Nothing, which XElement.Add ignores, so those
      ' items are dropped from the output.
      For Each ti As BaseToolTipItem In stool.Items
        toolList.Add(SerializeTooltipItem(ti))
      Next
      Return toolList.ToString()
    End Function

    Private Function SerializeTooltipItem(tti As BaseToolTipItem) As XElement
      Dim v As XElement
      If TypeOf tti Is ToolTipTitleItem Then
        Dim tt = DirectCast(tti, ToolTipTitleItem)
        v = <tti/>
        v.Add(New XAttribute("type", "title"))
        v.Add(<Text><%= tt.Text %></Text>)
        ' The image is stored as PNG through ToBase64String and the font through ToText; restore
        ' reverses them with ToImg and ToFont.
        v.Add(<Image><%= tt.Image.ToBase64String(System.Drawing.Imaging.ImageFormat.Png) %></Image>)
        v.Add(<ImageToTextDistance><%= tt.ImageToTextDistance %></ImageToTextDistance>)
        v.Add(<Font><%= tt.Font.ToText() %></Font>)
        v.Add(<AllowHtmlText><%= tt.AllowHtmlText %></AllowHtmlText>)
        Return v
      ElseIf TypeOf tti Is ToolTipItem Then
        Dim tt As ToolTipItem = DirectCast(tti, ToolTipItem)
        v = <tti/>
        v.Add(New XAttribute("type", "body"))
        v.Add(<Text><%= tt.Text %></Text>)
        v.Add(<Image><%= tt.Image.ToBase64String(System.Drawing.Imaging.ImageFormat.Png) %></Image>)
        v.Add(<ImageToTextDistance><%= tt.ImageToTextDistance %></ImageToTextDistance>)
        v.Add(<Font><%= tt.Font.ToText() %></Font>)
        v.Add(<AllowHtmlText><%= tt.AllowHtmlText %></AllowHtmlText>)
        Return v
      ElseIf TypeOf tti Is ToolTipSeparatorItem Then
        v = <tti/>
        v.Add(New XAttribute("type", "seperator"))
        Return v
      End If
      Return Nothing
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function RestoreToolTipFromString(ByVal toolDef As String) As SuperToolTip
      ' An empty definition gives Nothing rather than an empty tooltip.
      If String.IsNullOrEmpty(toolDef) Then Return Nothing
      Dim lTooltip As SuperToolTip = New SuperToolTip()
      Try
        Dim lRoot = XElement.Parse(toolDef)
        ' MaxWidth defaults to 300 when the attribute is missing.
        lTooltip.MaxWidth = Nz(lRoot.@MaxWidth, 300).ToInteger()
        For Each v In lRoot.Descendants("tti")
          Dim lToolTipItem As BaseToolTipItem = DeSerializeTooltipItem(v)
          If lToolTipItem IsNot Nothing Then
            lTooltip.Items.Add(lToolTipItem)
          End If
        Next

      Catch ex As Exception
        ' Any parse or conversion failure is logged, and the tooltip is still returned with the
        ' items added before the failure.
        TextLogger.Log(ex)
      End Try
      Return lTooltip
    End Function

    Private Function DeSerializeTooltipItem(ele As XElement) As BaseToolTipItem
      If Nz(ele.@type, String.Empty) = "title" Then
        Dim tti As New ToolTipTitleItem()
        tti.Text = Nz(ele.Descendants("Text").Value, String.Empty)
        tti.Image = Nz(ele.Descendants("Image").Value, String.Empty).ToImg()
        tti.Font = Nz(ele.Descendants("Font").Value, String.Empty).ToFont()
        ' The image distance defaults to 10 when absent.
        tti.ImageToTextDistance = Nz(ele.Descendants("ImageToTextDistance").Value, 10).ToInteger()
        ' AllowHtmlText is parsed by name, ignoring case, so a saved True or False maps back. When
        ' the element is absent, the string "0" parses to the enum member whose value is 0, and an
        ' unknown name throws into the caller's Catch.
        tti.AllowHtmlText = CType([Enum].Parse(GetType(DevExpress.Utils.DefaultBoolean), Nz(ele.Descendants("AllowHtmlText").Value, 0).ToString(), True), DevExpress.Utils.DefaultBoolean)
        Return tti
      ElseIf Nz(ele.@type, String.Empty) = "body" Then
        Dim tti As New ToolTipItem()
        tti.Text = Nz(ele.Descendants("Text").Value, String.Empty)
        tti.Image = Nz(ele.Descendants("Image").Value, String.Empty).ToImg()
        tti.Font = Nz(ele.Descendants("Font").Value, String.Empty).ToFont()
        tti.ImageToTextDistance = Nz(ele.Descendants("ImageToTextDistance").Value, 10).ToInteger()
        tti.AllowHtmlText = CType([Enum].Parse(GetType(DevExpress.Utils.DefaultBoolean), Nz(ele.Descendants("AllowHtmlText").Value, 0).ToString(), True), DevExpress.Utils.DefaultBoolean)
        Return tti
      ElseIf Nz(ele.@type, String.Empty) = "seperator" Then
        Dim tti As New ToolTipSeparatorItem()
        Return tti
      End If
      Return Nothing
    End Function
  End Module
End Namespace
