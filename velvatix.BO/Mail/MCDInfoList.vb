Imports System.Net.Mail
Imports System.Text
Imports System.Text.RegularExpressions

Namespace BO.Mail

    ''' <summary>
    ''' Only shared members and a private constructor, so it cannot be instantiated; it turns a
    ''' stored MCD row into an MCDInfo.
    ''' </summary>
    Public NotInheritable Class MCDInfoList
        Private Sub New()
        End Sub

        ''' <summary>The stored mail command of that code.</summary>
        Public Shared Function GetMCDInfo(pMcdCode As String) As MCDInfo
            Dim _row = MCD.FindRow(MCD.Load(), pMcdCode)
            ' An unknown code throws instead of returning Nothing, so a caller can use the result
            ' directly; the code match is case-insensitive (MCD.FindRow).
            If _row Is Nothing Then Throw New ArgumentException(String.Format("Mail command {0} does not exist.", pMcdCode))
            Return New MCDInfo(_row.Field(Of String)("McdCode"), _row.Field(Of String)("Descriptn"),
                               _row.Field(Of String)("Template"), _row.Field(Of String)("Target"))
        End Function
    End Class

    ''' <summary>A stored mail command, ready to run.</summary>
    Public Class MCDInfo
        Public ReadOnly Property McdCode As String
        Public ReadOnly Property Descriptn As String
        Public ReadOnly Property Template As String
        Public ReadOnly Property Target As String

        Friend Sub New(pMcdCode As String, pDescriptn As String, pTemplate As String, pTarget As String)
            McdCode = pMcdCode
            ' Null row fields become empty texts, so Run's Regex.Replace and the mail body never
            ' get Nothing.
            Descriptn = If(pDescriptn, String.Empty)
            Template = If(pTemplate, String.Empty)
            Target = If(pTarget, String.Empty)
        End Sub

        ''' <summary>Sends one mail to each address of the "receipient" argument (comma or semicolon separated):
        ''' the subject is Descriptn with its {Key} placeholders filled from the arguments, the body lists the
        ''' rows of the table attached as the arguments' BO.</summary>
        Public Sub Run(pArgs As velvatixCmdArgs)
            ' Each {Key} made of word characters is replaced by the argument of that key, with the
            ' placeholder text itself passed as the second argument; for example "Orders {Region}"
            ' with Region=North gives "Orders North".
            Dim _subject = Regex.Replace(Descriptn, "\{(\w+)\}", Function(m) pArgs.GetValueByKey(m.Groups(1).Value, m.Value))
            ' When the arguments' object is not a DataTable, TryCast gives Nothing and the body
            ' holds only the heading.
            Dim _body = MailBody(_subject, TryCast(pArgs._bo, DataTable))
            ' For example "a, b;;c " gives a, b and c; empty and whitespace-only entries are
            ' dropped.
            Dim _recipients = pArgs.GetValueByKey("receipient").Split({","c, ";"c}, StringSplitOptions.RemoveEmptyEntries).
                Select(Function(r) r.Trim()).Where(Function(r) r.Length > 0)
            ' One client serves every recipient and is disposed after the loop; each recipient
            ' gets a separate message, so no one sees the other addresses.
            Using _client = CreateClient()
                For Each _recipient In _recipients
                    Using _mail As New MailMessage(StoreSettings.MailFrom, _recipient, _subject, _body) With {.IsBodyHtml = True}
                        _client.Send(_mail)
                    End Using
                Next
            End Using
        End Sub

        ''' <summary>
        ''' Builds an HTML page: the subject as a heading, then a bordered table with one header
        ''' cell per column and one row per data row; every text is HTML-encoded so values with &lt;
        ''' or &amp; cannot break the markup.
        ''' </summary>
        Private Shared Function MailBody(pSubject As String, pTable As DataTable) As String
            Dim _html As New StringBuilder
            _html.AppendFormat("<html><body><h3>{0}</h3>", Net.WebUtility.HtmlEncode(pSubject))
            If pTable IsNot Nothing Then
                _html.Append("<table border=""1""><tr>")
                For Each _col As DataColumn In pTable.Columns
                    _html.AppendFormat("<th>{0}</th>", Net.WebUtility.HtmlEncode(_col.ColumnName))
                Next
                _html.Append("</tr>")
                For Each _row As DataRow In pTable.Rows
                    _html.Append("<tr>")
                    ' ItemArray follows column order, so cells line up with the headers; DBNull
                    ' becomes empty text.
                    For Each _value In _row.ItemArray
                        _html.AppendFormat("<td>{0}</td>", Net.WebUtility.HtmlEncode(Convert.ToString(_value)))
                    Next
                    _html.Append("</tr>")
                Next
                _html.Append("</table>")
            End If
            Return _html.Append("</body></html>").ToString()
        End Function

        ''' <summary>An SMTP client for the configured host, or one that writes into the pickup folder.</summary>
        Private Shared Function CreateClient() As SmtpClient
            ' A configured host takes precedence; otherwise mails are written as files into the
            ' pickup folder.
            If Not String.IsNullOrEmpty(StoreSettings.SmtpHost) Then Return New SmtpClient(StoreSettings.SmtpHost)
            ' The pickup folder is created first; CreateDirectory does nothing when it already
            ' exists.
            IO.Directory.CreateDirectory(StoreSettings.MailPickupFolder)
            Return New SmtpClient With {.DeliveryMethod = SmtpDeliveryMethod.SpecifiedPickupDirectory,
                                        .PickupDirectoryLocation = StoreSettings.MailPickupFolder}
        End Function
    End Class

End Namespace
