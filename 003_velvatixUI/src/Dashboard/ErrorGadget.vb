Namespace Dashboard
''' <summary>
''' Shows _errorMessage read-only. The text changes only on RefreshGadget.
''' </summary>
Public Class ErrorGadget
    Inherits UCGadget
    Public _errorMessage As String
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
    Public Overrides Sub RefreshGadget()
        Me.TextBox2.Text = _errorMessage
    End Sub
    ''' <summary>Nothing is stored for a gadget that failed to load: loading shows the message.</summary>
    Public Overrides Sub LoadGadget()
        RefreshGadget()
    End Sub
End Class
End Namespace
