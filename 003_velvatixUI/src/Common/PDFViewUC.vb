''' <summary>
''' A part that shows a PDF file (the command's default parameter) in a web browser control; Print and Close as actions.
''' Opened by the command GetType(PDFViewUC).ToClassSchemaName.Leaf.
''' </summary>
Public Class PDFViewUC
    Inherits UCBase

    Private ReadOnly _browser As New WebBrowser With {.Dock = DockStyle.Fill}
    Private ReadOnly _file As String

    Public Sub New(args As velvatixCmdArgs)
        MyBase.New(args)
        _file = Convert.ToString(args.GetDefaultParameter())
        Controls.Add(_browser)
        If Not String.IsNullOrEmpty(_file) AndAlso IO.File.Exists(_file) Then _browser.Navigate(New Uri(IO.Path.GetFullPath(_file)))
    End Sub

    Public Overrides ReadOnly Property PartTitle As String
        Get
            Return IO.Path.GetFileName(_file)
        End Get
    End Property

    Public Overrides Function GetIdValue() As Object
        Return _file
    End Function

    Protected Overrides Sub RouteCommand(cmd As String)
        Select Case cmd
            Case "Print"
                _browser.ShowPrintDialog()
            Case Else
                MyBase.RouteCommand(cmd)
        End Select
    End Sub
End Class
