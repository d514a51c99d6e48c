' Shows a bound list read-only in a DevExpress LayoutView inside a panel, and implements
' IpbsControl. The constructor keeps the list and the Load handler binds it after configuring the
' view; LoadItems can rebind another list later. Translate sets the column captions. SaveSettings
' and RestoreSettings round-trip the panel border style and the view layout as XML.
Imports velvatix.Helper
Imports velvatix.UI.Extensions
Namespace Controls
Public Class velvatixLayoutView
    Implements IpbsControl

    Private _ctrId As String = String.Empty
    Public Function GetIdValue() As String Implements IpbsControl.GetIdValue
        ' The underscore separates the prefix from the id, e.g. ctrId "3" gives
        ' "velvatixLayoutView_3".
        Return "velvatixLayoutView_" & _ctrId
    End Function
    Dim _items As IEnumerable
    Public Sub New(ByVal thelist As IEnumerable, ByVal ctrId As String)
        _items = thelist
        _ctrId = ctrId
        InitializeComponent()
    End Sub

    Private Sub velvatixNavigator_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        Me.SuspendLayout()
        ' The carousel radius follows the control's width at load time and is not updated when the
        ' control is resized later.
        LayoutView1.OptionsCarouselMode.Radius = Me.Width
        LayoutView1.OptionsBehavior.AllowAddRows = DevExpress.Utils.DefaultBoolean.False
        LayoutView1.OptionsBehavior.AllowDeleteRows = DevExpress.Utils.DefaultBoolean.False
        LayoutView1.OptionsBehavior.Editable = False
        LoadItems(_items)
        Me.ResumeLayout()

    End Sub
    ''' <summary>
    ''' Replaces the held list and rebinds it as the grid's data source, so it can be called after
    ''' load to show a different list.
    ''' </summary>
    Public Sub LoadItems(ByVal thelist As IEnumerable)
        _items = thelist
        GridControl1.DataSource = _items

    End Sub

    Public Sub Translate() Implements IpbsControl.Translate
        Dim lvwColumn As DevExpress.XtraGrid.Columns.LayoutViewColumn
        For Each lvwColumn In LayoutView1.Columns
            ' A customization caption takes precedence; otherwise the caption is the resource
            ' string looked up by the column's field name.
            If String.IsNullOrEmpty(lvwColumn.CustomizationCaption) Then
                lvwColumn.Caption = SatResourceProxy.ResStr(lvwColumn.FieldName)
            Else
                lvwColumn.Caption = lvwColumn.CustomizationCaption
            End If
        Next

    End Sub
    Public Function SaveSettings() As System.Xml.Linq.XElement Implements IpbsControl.SaveSettings
        ' The element carries no id or type attributes. The border style is stored as an integer
        ' and the view layout under lv, the names RestoreSettings reads back.
        Dim VelvatixControl = <velvatixControl></velvatixControl>
        With VelvatixControl
            .Add(<BorderStyle><%= CType(PanelControl1.BorderStyle, Integer) %></BorderStyle>)
            .Add(<lv><%= GridExtentions.SaveLayoutToString(LayoutView1) %></lv>)
        End With
        Return VelvatixControl
    End Function
    Public Sub RestoreSettings(ByVal lay As System.Xml.Linq.XElement) Implements IpbsControl.RestoreSettings
        PanelControl1.BorderStyle = Nz(lay.Descendants("BorderStyle").Value, 0).ToInteger
        GridExtentions.RestoreLayoutFromString(LayoutView1, lay.Descendants("lv").Value)
    End Sub
    Public Function GetCoreControl() Implements IpbsControl.GetCoreControl
        Return LayoutView1
    End Function

    Public Sub SaveState() Implements IpbsControl.SaveState

    End Sub

    Public Sub LoadState() Implements IpbsControl.LoadState

    End Sub
End Class
End Namespace
