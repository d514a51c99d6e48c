''' <summary>Opens the help topic of a field or part: the topic file "&lt;topic&gt;.htm" in the Help folder beside the program.</summary>
Public NotInheritable Class OnlineHelp
    Private Sub New()
    End Sub

    Public Shared Sub ShowTopic(topic As String)
        If String.IsNullOrEmpty(topic) Then Return
        Dim file = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Help", topic & ".htm")
        If IO.File.Exists(file) Then
            Process_Start(file)
        Else
            MsgBox.ShowError(SatResourceProxy.ResStr("No help topic for {0}"), topic)
        End If
    End Sub
End Class
