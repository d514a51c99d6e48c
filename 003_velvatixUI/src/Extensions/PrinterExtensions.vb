' Saves the print setup of a PrintableComponentLink to one XML string and restores it from that
' string. Saving puts the header/footer, page settings and watermark, each turned into a string by
' GZip.Stream2String, under a <prn> root, along with the document's ScaleFactor and
' AutoFitToPagesWidth. Restoring reads the same element names and feeds each non-empty block back
' through a MemoryStream. It then copies the restored page settings onto the link and returns the
' scale factor to the caller instead of applying it.
Imports System.IO
Imports System.Runtime.CompilerServices
Imports DevExpress.XtraPrinting
Imports velvatix.Helper

Namespace Extensions
  Friend Module PrinterExtensions
    ''' <summary>
    '''   Saves a PrintingLink instance to Xml string including Page Settings in addition to header and footer.
    '''   This may have to be called if other printable components are used in future
    ''' </summary>
    ''' <param name="printSettings">Print Settings to be saved to string</param>
    ''' <returns>XML representation of PrintSettings</returns>
    <Extension()>
    Public Function SaveSettingsToString(printSettings As PrintableComponentLink) As String
      Dim lSerString As String
      Dim lSerPageSetttings As String
      Dim lSerWatermark As String
      Dim lRoot As XElement
      lRoot = <prn></prn>
      lSerString = String.Empty
      Using lStream As New MemoryStream()
        printSettings.SavePageHeaderFooterToStream(lStream)
        lSerString = GZip.Stream2String(lStream)
      End Using

      ' SetElementValue creates the child element on first use, and element order does not matter
      ' because the restore side finds each element by name.
      lRoot.SetElementValue("header", lSerString)

      lSerPageSetttings = String.Empty
      Using lStream As New MemoryStream()
        printSettings.PrintingSystem.PageSettings.SaveToStream(lStream)
        lSerPageSetttings = GZip.Stream2String(lStream)
      End Using

      lRoot.SetElementValue("page", lSerPageSetttings)
      lSerWatermark = String.Empty

      Using lStream As New MemoryStream()
        printSettings.PrintingSystem.Watermark.SaveToStream(lStream)
        lSerWatermark = GZip.Stream2String(lStream)
      End Using

      lRoot.SetElementValue("watermark", lSerWatermark)
      ' Numbers are stored as element text, so a ScaleFactor of 0.75 becomes
      ' <ScaleFactor>0.75</ScaleFactor>; restore converts them back with ToDecimal and ToInteger.
      lRoot.SetElementValue("ScaleFactor", printSettings.PrintingSystem.Document.ScaleFactor)
      lRoot.SetElementValue("AutoFitToPagesWidth", printSettings.PrintingSystem.Document.AutoFitToPagesWidth)
      Return lRoot.ToString()
    End Function


    ''' <summary>
    '''   Restores header and footer settings from Xml string
    ''' </summary>
    ''' <param name="printSettings">The printing link to be restored</param>
    ''' <param name="settings">Xml string</param>
    <Extension()>
    Public Sub RestoreSettingsFromString(printSettings As PrintableComponentLink,
                                         settings As String, ByRef ScaleFactor As Single)
      ' A null or empty string leaves the link untouched, and ScaleFactor keeps the value the
      ' caller passed in.
      If String.IsNullOrEmpty(settings) Then Return

      Dim lRoot = XElement.Parse(settings)
      ' The XML axis Value returns the text of the first matching element, or Nothing when there
      ' is none, so a missing block becomes an empty string and is skipped.
      Dim sHeader As String = Nz(lRoot.Descendants("header").Value, String.Empty)

      If Not String.IsNullOrEmpty(sHeader) Then
        Using lStream As New MemoryStream()
          ' The writer is flushed but not disposed, because disposing it would also close lStream
          ' before the restore reads it; the position is then rewound because writing leaves it at
          ' the end.
          Dim lWrt As New StreamWriter(lStream)
          lWrt.Write(sHeader)
          lWrt.Flush()
          lStream.Position = 0
          printSettings.RestorePageHeaderFooterFromStream(lStream)
        End Using
      End If

      Dim sPage As String = Nz(lRoot.Descendants("page").Value, String.Empty)

      If Not String.IsNullOrEmpty(sPage) Then
        Using lStream As New MemoryStream()
          Dim lWrt As New StreamWriter(lStream)
          lWrt.Write(sPage)
          lWrt.Flush()
          lStream.Position = 0
          printSettings.PrintingSystem.PageSettings.RestoreFromStream(lStream)
        End Using
      End If


      Dim sWatermark As String = Nz(lRoot.Descendants("watermark").Value, String.Empty)
      If Not String.IsNullOrEmpty(sWatermark) Then
        Using lStream As New MemoryStream()
          Dim lWrt As New StreamWriter(lStream)
          lWrt.Write(sWatermark)
          lWrt.Flush()
          lStream.Position = 0
          printSettings.PrintingSystem.Watermark.RestoreFromStream(lStream)
        End Using
      End If

      ' Synchronizing print link settings with page settings
      printSettings.Landscape = printSettings.PrintingSystem.PageSettings.Landscape
      printSettings.PaperKind = printSettings.PrintingSystem.PageSettings.PaperKind
      printSettings.PaperName = printSettings.PrintingSystem.PageSettings.PaperName
      printSettings.MinMargins = printSettings.PrintingSystem.PageSettings.MinMargins
      printSettings.Margins = printSettings.PrintingSystem.PageSettings.Margins
      ' AutoFitToPagesWidth falls back to 0 when the element is absent.
      printSettings.PrintingSystem.Document.AutoFitToPagesWidth =
        Nz(lRoot.Descendants("AutoFitToPagesWidth").Value, 0).ToInteger
      ' The scale factor is set only through the ByRef argument: a missing element gives 1, and a
      ' saved 0.8 gives 0.8.
      ScaleFactor = Nz(lRoot.Descendants("ScaleFactor").Value, 1).ToDecimal
    End Sub
  End Module
End Namespace
