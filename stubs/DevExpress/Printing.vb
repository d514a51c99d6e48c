' Stand-in for DevExpress.XtraPrinting and DevExpress.XtraPrintingLinks: a link prints its component's rows as text
' lines through System.Drawing.Printing; page settings, header/footer and watermark round-trip as XML text.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.IO
Imports System.Windows.Forms

Namespace DevExpress.XtraPrinting
    ''' <summary>A control that can be printed: it gives its content as text lines.</summary>
    Public Interface IPrintable
        Function GetPrintLines() As List(Of String)
    End Interface

    Partial Public Class XtraPageSettingsBase
        Public Property Landscape As Boolean
        Public Property PaperKind As PaperKind = PaperKind.A4
        Public Property PaperName As String = String.Empty
        Public Property Margins As New Margins(50, 50, 50, 50)
        Public Property MinMargins As New Margins(10, 10, 10, 10)
        Public Property PrinterName As String = String.Empty

        Public Function ToXml() As XElement
            Return New XElement("PageSettings", New XAttribute("Landscape", Landscape), New XAttribute("PaperKind", PaperKind.ToString()),
                New XAttribute("PaperName", PaperName), New XAttribute("PrinterName", PrinterName),
                New XAttribute("Margins", String.Join(",", Margins.Left, Margins.Right, Margins.Top, Margins.Bottom)),
                New XAttribute("MinMargins", String.Join(",", MinMargins.Left, MinMargins.Right, MinMargins.Top, MinMargins.Bottom)))
        End Function

        Public Sub FromXml(x As XElement)
            If x Is Nothing Then Return
            Landscape = CBool(If(x.@Landscape, "False"))
            [Enum].TryParse(x.@PaperKind, PaperKind)
            PaperName = If(x.@PaperName, "") : PrinterName = If(x.@PrinterName, "")
            Margins = ParseMargins(x.@Margins, Margins) : MinMargins = ParseMargins(x.@MinMargins, MinMargins)
        End Sub

        Private Shared Function ParseMargins(s As String, fallback As Margins) As Margins
            Dim p = If(s, "").Split(","c)
            If p.Length <> 4 Then Return fallback
            Return New Margins(CInt(p(0)), CInt(p(1)), CInt(p(2)), CInt(p(3)))
        End Function

        ''' <summary>Writes the settings as XML text.</summary>
        Public Sub SaveToStream(stream As Stream)
            Dim w As New StreamWriter(stream)
            w.Write(ToXml().ToString())
            w.Flush()
        End Sub

        Public Sub RestoreFromStream(stream As Stream)
            FromXml(XElement.Load(stream))
        End Sub

        Public Sub Assign(margins As Margins, paperKind As PaperKind, paperName As String, landscape As Boolean)
            Me.Margins = margins : Me.PaperKind = paperKind : Me.PaperName = paperName : Me.Landscape = landscape
        End Sub
    End Class

    Partial Public Class XtraPageSettings
        Inherits XtraPageSettingsBase
    End Class

    Partial Public Class Watermark
        Public Property Text As String = String.Empty
        Public Property Font As Font
        Public Property ForeColor As Color = Color.Gray
        Public Property TextTransparency As Integer = 50
        Public Property ShowBehind As Boolean
        Public Property Image As Image
        Public Property PageRange As String = String.Empty

        Public Sub SaveToStream(stream As Stream)
            Dim w As New StreamWriter(stream)
            w.Write(New XElement("Watermark", New XAttribute("Text", Text), New XAttribute("PageRange", PageRange),
                New XAttribute("ForeColor", ForeColor.ToArgb()), New XAttribute("Transparency", TextTransparency), New XAttribute("ShowBehind", ShowBehind)).ToString())
            w.Flush()
        End Sub

        Public Sub RestoreFromStream(stream As Stream)
            Dim x = XElement.Load(stream)
            Text = If(x.@Text, "") : PageRange = If(x.@PageRange, "")
            If x.@ForeColor IsNot Nothing Then ForeColor = Color.FromArgb(CInt(x.@ForeColor))
            If x.@Transparency IsNot Nothing Then TextTransparency = CInt(x.@Transparency)
            If x.@ShowBehind IsNot Nothing Then ShowBehind = CBool(x.@ShowBehind)
        End Sub

    End Class

    Partial Public Class Page
        Public Property Index As Integer
        Public ReadOnly Property Lines As New List(Of String)
        Private _image As Byte()

        ''' <summary>The page as a PNG image: its lines drawn on an A4-proportioned page, or the image set for it.</summary>
        Public Property ImageBytes As Byte()
            Get
                If _image IsNot Nothing Then Return _image
                Using bmp As New Bitmap(595, 842)
                    Using g = Graphics.FromImage(bmp)
                        g.Clear(Color.White)
                        Dim y As Single = 40
                        Using f As New Font(FontFamily.GenericMonospace, 8)
                            For Each l In Lines
                                g.DrawString(l.Replace(vbTab, "  "), f, Brushes.Black, 36, y)
                                y += 11
                            Next
                        End Using
                    End Using
                    Using ms As New MemoryStream
                        bmp.Save(ms, Imaging.ImageFormat.Png)
                        Return ms.ToArray()
                    End Using
                End Using
            End Get
            Set(value As Byte())
                _image = value
            End Set
        End Property
    End Class

    Partial Public Class Pages
        Inherits List(Of Page)
        Public Overloads Sub AddRange(pages As Pages)
            MyBase.AddRange(pages)
        End Sub
    End Class

    Partial Public Class Document
        Public Property ScaleFactor As Single = 1
        Public Property AutoFitToPagesWidth As Integer
        Public Property Name As String
        Public ReadOnly Property Pages As New Pages
    End Class

    Partial Public Class PageHeaderFooter
        Public ReadOnly Property Header As New PageHeaderArea
        Public ReadOnly Property Footer As New PageHeaderArea
    End Class

    Partial Public Class PageHeaderArea
        Public ReadOnly Property Content As New List(Of String)
        Public Property Font As Font
    End Class

    ''' <summary>Holds the document built from a link and its page settings; prints and exports it.</summary>
    Partial Public Class PrintingSystemBase
        Inherits Component
        Public ReadOnly Property PageSettings As New XtraPageSettings
        Public ReadOnly Property Watermark As New Watermark
        Public ReadOnly Property Document As New Document
        Public ReadOnly Property Pages As Pages
            Get
                Return Document.Pages
            End Get
        End Property
        Friend Lines As New List(Of String)
        Friend Title As String

        Private _building As Boolean

        ''' <summary>Starts adding pages by hand (AddPSPage); End finishes.</summary>
        Public Sub Begin()
            _building = True
        End Sub

        Public Sub [End]()
            _building = False
        End Sub

        Public Sub AddPSPage(page As Page)
            page.Index = Document.Pages.Count
            Document.Pages.Add(page)
        End Sub

        ''' <summary>Calls the handler for each page with the pages and the page count.</summary>
        Public Sub ProcessPages(handler As Action(Of Pages, Page, Integer))
            For Each pg In Document.Pages.ToList()
                handler(Document.Pages, pg, Document.Pages.Count)
            Next
        End Sub

        ''' <summary>Splits the lines into pages of 60 lines.</summary>
        Friend Sub BuildPages()
            ' Pages always hold 60 lines each, whatever the paper kind, orientation, margins or
            ' scale factor, and no lines still give one empty page; DevExpress instead breaks
            ' pages by the space the content takes on the page.
            Document.Pages.Clear()
            For i = 0 To Math.Max(0, Lines.Count - 1) Step 60
                Dim p As New Page With {.Index = Document.Pages.Count}
                p.Lines.AddRange(Lines.Skip(i).Take(60))
                Document.Pages.Add(p)
            Next
        End Sub

        Public Function CreatePrintDocument() As PrintDocument
            Dim doc As New PrintDocument With {.DocumentName = If(Title, Document.Name)}
            ' Only orientation, margins and printer name reach the print job; PaperKind,
            ' PaperName, MinMargins and Document.AutoFitToPagesWidth are not applied, while
            ' DevExpress prints on the chosen paper and can fit content to page width.
            doc.DefaultPageSettings.Landscape = PageSettings.Landscape
            doc.DefaultPageSettings.Margins = PageSettings.Margins
            If Not String.IsNullOrEmpty(PageSettings.PrinterName) Then doc.PrinterSettings.PrinterName = PageSettings.PrinterName
            Dim pageIndex = 0
            AddHandler doc.BeginPrint, Sub() pageIndex = 0
            AddHandler doc.PrintPage,
                Sub(s, e)
                    Dim y As Single = e.MarginBounds.Top
                    Using f As New Font(FontFamily.GenericMonospace, 8.0F * Math.Max(0.1F, Document.ScaleFactor))
                        ' Only the watermark text is drawn, on every page and over the content;
                        ' its Image, Font, ShowBehind and PageRange are ignored, unlike
                        ' DevExpress, which honours them.
                        If Not String.IsNullOrEmpty(Watermark.Text) Then
                            Using wb As New SolidBrush(Color.FromArgb(255 - Watermark.TextTransparency * 255 \ 100, Watermark.ForeColor))
                                e.Graphics.DrawString(Watermark.Text, New Font(FontFamily.GenericSansSerif, 48), wb, e.MarginBounds.Left, e.MarginBounds.Top + e.MarginBounds.Height \ 3)
                            End Using
                        End If
                        Dim lines = If(pageIndex < Document.Pages.Count, Document.Pages(pageIndex).Lines, New List(Of String))
                        For Each l In lines
                            e.Graphics.DrawString(l.Replace(vbTab, "  |  "), f, Brushes.Black, e.MarginBounds.Left, y)
                            y += f.GetHeight(e.Graphics)
                        Next
                    End Using
                    pageIndex += 1
                    e.HasMorePages = pageIndex < Document.Pages.Count
                End Sub
            Return doc
        End Function

        Public Sub Print()
            CreatePrintDocument().Print()
        End Sub

        Public Sub Print(printerName As String)
            PageSettings.PrinterName = printerName
            Print()
        End Sub

        Public Sub ExportToText(path As String)
            File.WriteAllLines(path, Lines)
        End Sub

        Public Sub SaveDocument(path As String)
            ' Writes the raw text lines, whereas DevExpress SaveDocument stores the laid-out
            ' document in its own format; the LoadDocument overloads here likewise read plain text
            ' lines.
            ExportToText(path)
        End Sub

        Public Sub LoadDocument(stream As Stream)
            Using r As New StreamReader(stream)
                Lines = r.ReadToEnd().Split({vbCrLf, vbLf}, StringSplitOptions.None).ToList()
            End Using
            BuildPages()
        End Sub

        Public Sub LoadDocument(path As String)
            Lines = File.ReadAllLines(path).ToList()
            BuildPages()
        End Sub
    End Class

    Partial Public Class PrintingSystem
        Inherits PrintingSystemBase
        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
            container?.Add(Me)
        End Sub
    End Class

    ''' <summary>Builds a printable document from a component and shows its preview or prints it.</summary>
    Partial Public Class LinkBase
        Inherits Component
        Private _ps As PrintingSystemBase

        Public Sub New()
            Me.New(New PrintingSystem)
        End Sub

        Public Sub New(ps As PrintingSystemBase)
            _ps = ps
        End Sub

        Public Property PrintingSystemBase As PrintingSystemBase
            Get
                Return _ps
            End Get
            Set(value As PrintingSystemBase)
                _ps = value
            End Set
        End Property

        Public Property PrintingSystem As PrintingSystemBase
            Get
                Return _ps
            End Get
            Set(value As PrintingSystemBase)
                _ps = value
            End Set
        End Property

        Public ReadOnly Property PageHeaderFooter As New PageHeaderFooter
        Public Property Landscape As Boolean
        Public Property PaperKind As PaperKind = PaperKind.A4
        Public Property PaperName As String = String.Empty
        Public Property Margins As New Margins(50, 50, 50, 50)
        Public Property MinMargins As New Margins(10, 10, 10, 10)

        Protected Overridable Function GetLines() As List(Of String)
            Return New List(Of String)
        End Function

        Public Sub CreateDocument()
            _ps.PageSettings.Landscape = Landscape : _ps.PageSettings.PaperKind = PaperKind : _ps.PageSettings.Margins = Margins
            _ps.Lines = New List(Of String)
            ' Header and footer texts become ordinary lines once at the start and end of the whole
            ' document, with empty entries dropped, unlike DevExpress, which repeats the page
            ' header and footer on every page.
            _ps.Lines.AddRange(PageHeaderFooter.Header.Content.Where(Function(s) s <> ""))
            _ps.Lines.AddRange(GetLines())
            _ps.Lines.AddRange(PageHeaderFooter.Footer.Content.Where(Function(s) s <> ""))
            _ps.BuildPages()
        End Sub

        Public Sub CreateDocument(ps As PrintingSystemBase)
            _ps = ps
            CreateDocument()
        End Sub

        Public Sub ShowPreviewDialog()
            CreateDocument()
            Using t As New PrintTool(_ps)
                t.ShowPreviewDialog()
            End Using
        End Sub

        ''' <summary>
        ''' The lookAndFeel argument is ignored and a plain WinForms PrintPreviewDialog is shown
        ''' instead of the DevExpress ribbon preview form; PrintTool.ShowRibbonPreviewDialog does
        ''' the same.
        ''' </summary>
        Public Sub ShowRibbonPreviewDialog(lookAndFeel As Object)
            ShowPreviewDialog()
        End Sub

        Public Sub Print()
            CreateDocument()
            _ps.Print()
        End Sub

        Public Sub Print(printerName As String)
            CreateDocument()
            _ps.Print(printerName)
        End Sub

        Public Sub PrintDlg()
            CreateDocument()
            Using t As New PrintTool(_ps)
                t.PrintDialog()
            End Using
        End Sub

        ''' <summary>Header/footer texts as XML text.</summary>
        Public Sub SavePageHeaderFooterToStream(stream As Stream)
            Dim w As New StreamWriter(stream)
            w.Write(New XElement("PageHeaderFooter",
                New XElement("Header", PageHeaderFooter.Header.Content.Select(Function(s) New XElement("Text", s))),
                New XElement("Footer", PageHeaderFooter.Footer.Content.Select(Function(s) New XElement("Text", s)))).ToString())
            w.Flush()
        End Sub

        Public Sub RestorePageHeaderFooterFromStream(stream As Stream)
            Dim x = XElement.Load(stream)
            PageHeaderFooter.Header.Content.Clear()
            PageHeaderFooter.Footer.Content.Clear()
            PageHeaderFooter.Header.Content.AddRange(x.Element("Header")?.Elements("Text").Select(Function(e) e.Value))
            PageHeaderFooter.Footer.Content.AddRange(x.Element("Footer")?.Elements("Text").Select(Function(e) e.Value))
        End Sub

    End Class

    Partial Public Class Link
        Inherits LinkBase
        Public Sub New()
        End Sub
        Public Sub New(ps As PrintingSystemBase)
            MyBase.New(ps)
        End Sub
    End Class

    ''' <summary>Shows a print preview of a printing system's document and prints it; keeps printer settings in a file.</summary>
    Partial Public Class PrintTool
        Implements IDisposable
        Public Sub New(ps As PrintingSystemBase)
            PrintingSystem = ps
        End Sub
        Public ReadOnly Property PrintingSystem As PrintingSystemBase

        Public Sub ShowPreviewDialog()
            If PrintingSystem.Document.Pages.Count = 0 Then PrintingSystem.BuildPages()
            Using dlg As New PrintPreviewDialog With {.Document = PrintingSystem.CreatePrintDocument(), .Width = 900, .Height = 700}
                dlg.ShowDialog()
            End Using
        End Sub

        Public Sub ShowRibbonPreviewDialog()
            ShowPreviewDialog()
        End Sub

        Public Sub ShowRibbonPreviewDialog(lookAndFeel As Object)
            ShowPreviewDialog()
        End Sub

        Public Sub Print()
            PrintingSystem.Print()
        End Sub

        Public Sub Print(printerName As String)
            PrintingSystem.Print(printerName)
        End Sub

        Public Function PrintDialog() As Boolean?
            Using dlg As New PrintDialog With {.Document = PrintingSystem.CreatePrintDocument(), .UseEXDialog = True}
                If dlg.ShowDialog() <> DialogResult.OK Then Return False
                dlg.Document.Print()
                Return True
            End Using
        End Function

        Public Sub LoadPrinterSettings(path As String)
            PrintingSystem.PageSettings.FromXml(XElement.Load(path))
        End Sub

        Public Sub SavePrinterSettings(path As String)
            PrintingSystem.PageSettings.ToXml().Save(path)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraPrinting
    ''' <summary>A link whose document is its Component's print lines.</summary>
    Partial Public Class PrintableComponentLink
        Inherits LinkBase
        Public Sub New()
        End Sub
        Public Sub New(ps As PrintingSystemBase)
            MyBase.New(ps)
        End Sub
        Public Property Component As IPrintable

        ''' <summary>Binds the link to the printing system before its pages are built.</summary>
        Public Sub PrepareComponent(ps As PrintingSystemBase)
            PrintingSystem = ps
        End Sub

        Protected Overrides Function GetLines() As List(Of String)
            Return If(Component?.GetPrintLines(), New List(Of String))
        End Function
    End Class
End Namespace

Namespace DevExpress.XtraPrintingLinks
End Namespace
