Imports velvatix.Helper

Partial Public Class RangeSelector

    ''' <summary>Asks for a from/to range of codes of the list named by sourceCode (a link source code).</summary>
    Public Shared Sub SelectRange(ByVal sourceCode As String, ByRef FromValue As String, ByRef ToValue As String, Optional ByVal prompt As String = "", Optional ByVal filter As String = "")
        Dim infoList = TryCast(velvatix.BO.LinkSources.DetectInfoListBySourceCode(sourceCode), IEnumerable)
        If infoList Is Nothing Then
            RangeSelectorAdhoc.SelectValue(FromValue, ToValue, prompt, filter)
        Else
            SelectRangeFromInfoList(infoList, FromValue, ToValue, prompt, filter)
        End If
    End Sub

End Class

''' <summary>Asks for a free from/to range (two texts) when no list backs the key.</summary>
Public NotInheritable Class RangeSelectorAdhoc
    Private Sub New()
    End Sub

    Public Shared Function SelectValue(ByRef FromValue As String, ByRef ToValue As String, Optional ByVal prompt As String = "", Optional ByVal filter As String = "") As Boolean
        Using f As New Form With {.Text = If(String.IsNullOrEmpty(prompt), SatResourceProxy.ResStr("Select range"), prompt), .FormBorderStyle = FormBorderStyle.FixedDialog,
            .StartPosition = FormStartPosition.CenterParent, .MinimizeBox = False, .MaximizeBox = False, .ShowInTaskbar = False, .ClientSize = New Size(320, 110)}
            Dim t As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .Padding = New Padding(8)}
            Dim tFrom As New TextBox With {.Text = FromValue, .Width = 200}
            Dim tTo As New TextBox With {.Text = ToValue, .Width = 200}
            t.Controls.Add(New Label With {.Text = SatResourceProxy.ResStr("From"), .AutoSize = True})
            t.Controls.Add(tFrom)
            t.Controls.Add(New Label With {.Text = SatResourceProxy.ResStr("To"), .AutoSize = True})
            t.Controls.Add(tTo)
            Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Dock = DockStyle.Bottom}
            f.Controls.Add(t)
            f.Controls.Add(ok)
            f.AcceptButton = ok
            If f.ShowDialog(Form.ActiveForm) <> DialogResult.OK Then Return False
            FromValue = tFrom.Text
            ToValue = tTo.Text
            Return True
        End Using
    End Function
End Class

''' <summary>Asks the user for a text that must match a regular expression (an input parameter of a dashboard).</summary>
Public NotInheritable Class GetUserInputValue
    Private Sub New()
    End Sub

    ''' <summary>The entered text when it matches pattern (an empty pattern accepts any text); pDefault when cancelled.</summary>
    Public Shared Function GetStringMatchRegex(pattern As String, title As String, prompt As String, pDefault As String) As String
        Do
            Dim s = Interaction.InputBox(prompt, If(String.IsNullOrEmpty(title), Application.ProductName, title), pDefault)
            If String.IsNullOrEmpty(s) Then Return pDefault
            If String.IsNullOrEmpty(pattern) OrElse System.Text.RegularExpressions.Regex.IsMatch(s, pattern) Then Return s
            MsgBox.ShowError(SatResourceProxy.ResStr("The value does not match {0}"), pattern)
        Loop
    End Function
End Class

''' <summary>How a part's content container is built: one part per page, or several parts as tabs.</summary>
Public Enum ContentContainerType
    SingleUC = 0
    MultipleUCTabs = 1
End Enum
