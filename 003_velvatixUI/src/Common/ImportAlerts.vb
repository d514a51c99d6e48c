' The posting/hold alerts of the import parts that UCBase runs silently (journals, movements, orders, payroll):
' a link alert that opens the posted or held documents, like ADHIUC/WOIUC do for theirs.

Friend Module ImportAlertLinks
    ''' <summary>Alerts a link to the posted numbers: several open the list command with "&lt;&lt;n1,n2", one opens the document command.</summary>
    Friend Sub AlertNumbers(part As UCBase, refs As List(Of String), listCmd As String, docCmd As String, key As String, caption As String, label As String)
        If refs Is Nothing OrElse refs.Count = 0 Then Return
        If refs.Count > 1 Then
            Dim link As String = String.Format("phoebus://{0}?{1}=<<{2}", listCmd, key, refs.ConvertToParameter("", ",", ""))
            part.Alert(velvatixCmdArgs.LinkToData(link, SatResourceProxy.ResStr(caption), label & " {0}", refs.ConvertToParameter("", ",", "")))
        Else
            Dim link As String = String.Format("phoebus://{0}?{1}={2}", docCmd, key, refs(0))
            part.Alert(velvatixCmdArgs.LinkToData(link, SatResourceProxy.ResStr(caption), label & " {0}", refs(0)))
        End If
    End Sub
End Module

Namespace Global.velvatix.BO.LA
    ''' <summary>Journal import part's alerts (LA.JIUC): journals posted, or a batch held.</summary>
    Public NotInheritable Class JIUC
        Private Sub New()
        End Sub

        Public Shared Sub CreatePostingAlert(part As velvatix.UI.UCBase, count As Integer)
            part.Alert(velvatixCmdArgs.NewTextAlert(SatResourceProxy.ResStr("{0} journal(s) posted"), count))
        End Sub

        Public Shared Sub CreateHoldAlert(part As velvatix.UI.UCBase, batch As Object)
            Dim link As String = String.Format("phoebus://JQ?BATCH_NO={0}", batch)
            part.Alert(velvatixCmdArgs.LinkToData(link, SatResourceProxy.ResStr("Journals held"), "Batch# {0}", batch))
        End Sub
    End Class
End Namespace

Namespace PI
    ''' <summary>Movement import part's alerts: the batch posted or held.</summary>
    Public NotInheritable Class MIUC
        Private Sub New()
        End Sub

        Public Shared Sub CreatePostingAlert(part As UCBase, batch As Object)
            Dim link As String = String.Format("phoebus://MQ?BATCH_NO={0}", batch)
            part.Alert(velvatixCmdArgs.LinkToData(link, SatResourceProxy.ResStr("Movements posted"), "Batch# {0}", batch))
        End Sub

        Public Shared Sub CreateHoldAlert(part As UCBase, batch As String)
            Dim link As String = String.Format("phoebus://MQ?BATCH_NO={0}", batch)
            part.Alert(velvatixCmdArgs.LinkToData(link, SatResourceProxy.ResStr("Movements held"), "Batch# {0}", batch))
        End Sub
    End Class
End Namespace

Namespace PO
    Public NotInheritable Class POIUC
        Private Sub New()
        End Sub
        Public Shared Sub CreatePostingAlert(part As UCBase, refs As List(Of String))
            AlertNumbers(part, refs, "POHQ", "POH", "ORDER_NO", "Purchase order posted", "PO#")
        End Sub
    End Class

    Public NotInheritable Class PRHIUC
        Private Sub New()
        End Sub
        Public Shared Sub CreatePostingAlert(part As UCBase, refs As List(Of String))
            AlertNumbers(part, refs, "PRHQ", "PRH", "ORDER_NO", "Purchase receipt posted", "PR#")
        End Sub
    End Class

    Public NotInheritable Class RQHIUC
        Private Sub New()
        End Sub
        Public Shared Sub CreatePostingAlert(part As UCBase, refs As List(Of String))
            AlertNumbers(part, refs, "RQHQ", "RQH", "ORDER_NO", "Requisition posted", "RQ#")
        End Sub
    End Class
End Namespace

Namespace SO
    Public NotInheritable Class SOIUC
        Private Sub New()
        End Sub
        Public Shared Sub CreatePostingAlert(part As UCBase, refs As List(Of String))
            AlertNumbers(part, refs, "SOHQ", "SOH", "ORDER_NO", "Sales order posted", "SO#")
        End Sub
    End Class
End Namespace

Namespace HR
    ''' <summary>Payroll import part's alert: how many payroll records were posted.</summary>
    Public NotInheritable Class EPIUC
        Private Sub New()
        End Sub
        Public Shared Sub CreatePostingAlert(part As UCBase, count As Integer)
            part.Alert(velvatixCmdArgs.NewTextAlert(SatResourceProxy.ResStr("{0} payroll record(s) posted"), count))
        End Sub
    End Class
End Namespace
