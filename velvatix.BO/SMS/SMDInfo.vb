' velvatix.BO SMS: SMDInfo, an SMS command; with no SMS gateway here, messages go to the SMS outbox folder.
Imports System.IO
Imports System.Text.RegularExpressions

Namespace BO.SMS

    ''' <summary>An SMS command: its code, description and message text with {Key} placeholders.</summary>
    Partial Public Class SMDInfo

        Public Sub New()
        End Sub

        Public Property SmdCode As String = String.Empty
        Public Property Descriptn As String = String.Empty
        Public Property MsgText As String = String.Empty

        ''' <summary>Where messages are written, one text file each ("sms" in the data folder): the stand-in for the SMS gateway.</summary>
        Public Shared ReadOnly Property OutboxFolder As String
            Get
                Return Path.Combine(StoreSettings.DataFolder, "sms")
            End Get
        End Property

        ''' <summary>
        ''' Sends the message (UCBase's "sms" URL command): to each number of the "phone" (or "receipient") argument, with the
        ''' {Key} placeholders filled from the arguments, and to the Phone (or Mobile) of each row of the table, filled from
        ''' the row then the arguments. Returns what was sent, for the result alert.
        ''' </summary>
        Public Function Run(pArgs As Dictionary(Of String, String), pTable As DataTable) As String
            Dim args = If(pArgs, New Dictionary(Of String, String))
            Dim sent As New List(Of String)
            Dim phones = If(args.GetValueByKey("phone", ""), "")
            If phones = "" Then phones = If(args.GetValueByKey("receipient", ""), "")
            For Each p In phones.Split({","c, ";"c}, StringSplitOptions.RemoveEmptyEntries)
                Send(p.Trim(), Fill(args, Nothing), sent)
            Next
            If pTable IsNot Nothing Then
                Dim col = {"Phone", "Mobile"}.FirstOrDefault(Function(c) pTable.Columns.Contains(c))
                If col IsNot Nothing Then
                    For Each r As DataRow In pTable.Rows
                        Send(Convert.ToString(r(col)).Trim(), Fill(args, r), sent)
                    Next
                End If
            End If
            Return String.Format("{0}: {1} message(s) {2}", Descriptn, sent.Count, String.Join(", ", sent))
        End Function

        Private Function Fill(pArgs As Dictionary(Of String, String), pRow As DataRow) As String
            Return Regex.Replace(MsgText, "\{([\w.]+)\}", Function(m)
                                                              Dim k = m.Groups(1).Value
                                                              If pRow IsNot Nothing AndAlso pRow.Table.Columns.Contains(k) Then Return Convert.ToString(pRow(k))
                                                              Dim v As String = Nothing
                                                              Return If(pArgs.TryGetValue(k, v), v, m.Value)
                                                          End Function)
        End Function

        Private Sub Send(pPhone As String, pText As String, pSent As List(Of String))
            If pPhone = String.Empty Then Return
            Directory.CreateDirectory(OutboxFolder)
            Dim f = Path.Combine(OutboxFolder, String.Format("{0:yyyyMMddHHmmssfff}_{1}.txt", Date.Now, Guid.NewGuid().ToString("N").Substring(0, 8)))
            File.WriteAllText(f, String.Format("To: {0}{1}Command: {2}{1}{1}{3}", pPhone, Environment.NewLine, SmdCode, pText))
            pSent.Add(pPhone)
        End Sub
    End Class

End Namespace
