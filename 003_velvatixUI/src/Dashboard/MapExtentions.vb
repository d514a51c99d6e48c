Imports velvatix.UI.Extensions
Imports DevExpress.XtraMap

Namespace Dashboard

    ''' <summary>The map gadget's helpers: the colour table as XML text and a map item's attributes as a dictionary.</summary>
    Public Module MapExtentions

        Public Function SaveToString(points As List(Of HeatPoint)) As String
            Return New XElement("HeatPoints", points.Select(Function(p) p.ToXml())).ToString()
        End Function

        ''' <summary>The colour table saved by SaveToString; Nothing for empty text (the preset table is used then).</summary>
        Public Function RestoreHeatPointsFromString(text As String) As List(Of HeatPoint)
            If String.IsNullOrWhiteSpace(text) Then Return Nothing
            Return XElement.Parse(text).Elements("h").Select(Function(h) New HeatPoint With {.RangeStop = CDec(Val(CStr(h.@RangeStop))),
                .Color = ColorTranslator.FromHtml(CStr(h.@Color))}).ToList()
        End Function

        ''' <summary>A map item's attributes by name (values as text), for tooltips, captions and commands.</summary>
        Public Function GetMapAreaDictionary(item As Object) As Dictionary(Of String, String)
            Dim dic As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            Dim mi = TryCast(item, MapItem)
            If mi Is Nothing Then Return dic
            For Each a In mi.Attributes
                dic(a.Name) = Convert.ToString(a.Value)
            Next
            Return dic
        End Function
    End Module

    ''' <summary>
    ''' A panel to put the selected dashboards into a group: the group name typed here goes to the gallery's
    ''' MoveToGroup command, which gives it to each selected dashboard and saves it.
    ''' </summary>
    Public Class DDBGroupPart
        Inherits DevExpress.XtraEditors.XtraUserControl
        Implements IPopupPart

        Private ReadOnly _group As New TextBox With {.Dock = DockStyle.Top}

        Public Sub New()
            Size = New Size(320, 90)
            Dim ok As New Button With {.Text = SatResourceProxy.ResStr("OK"), .Dock = DockStyle.Bottom}
            AddHandler ok.Click, Sub() Apply()
            Controls.Add(_group)
            Controls.Add(New Label With {.Text = SatResourceProxy.ResStr("Home group"), .Dock = DockStyle.Top})
            Controls.Add(ok)
        End Sub

        Private Sub Apply()
            ' The panel sits in the flyout's popup window: the gallery is the flyout's owner.
            Dim fp = TryCast(Parent, DevExpress.Utils.FlyoutPanel)
            Dim gallery = If(Me.GetParent(Of DashboardGalleryUC)(), TryCast(fp?.OwnerControl, DashboardGalleryUC))
            If gallery Is Nothing OrElse String.IsNullOrWhiteSpace(_group.Text) Then Return
            gallery.RunURLCommand(New velvatixCmdArgs("MoveToGroup", _group.Text))
            fp?.HidePopup()
        End Sub

        Public ReadOnly Property Caption As String Implements IPopupPart.Caption
            Get
                Return SatResourceProxy.ResStr("Home group")
            End Get
        End Property

        Public Sub SetFocus() Implements IPopupPart.SetFocus
            _group.Focus()
        End Sub

        Public ReadOnly Property ReturnUrlCommand As String Implements IPopupPart.ReturnUrlCommand
            Get
                Return String.Empty
            End Get
        End Property
    End Class

    Partial Public Class DashboardGalleryUC
        ''' <summary>The codes of the dashboards chosen in the gallery.</summary>
        Friend Function SelectedDashboards() As List(Of String)
            Return _gallery.GetSelectedItems()
        End Function
    End Class

End Namespace
