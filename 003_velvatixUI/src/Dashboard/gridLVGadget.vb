' Hosts a carousel-style DevExpress LayoutView gadget whose navigator flag, image column and
' serialized view layout are saved as XML settings. The constructor fixes the view mode and
' appearance. RestoreSettingFromXML and SaveSettingsToXML round-trip the three fields through
' _settings on top of the base settings. LoadGadget loads the settings if needed, runs the base
' pipeline, binds data, applies the saved layout and locks editing, while RefreshGadget only
' re-runs and rebinds. Focusing a row runs the configured select command with that row's values,
' and a companion layout item exposes the navigator flag.
Imports System.Xml.Linq
Imports DevExpress.Utils
Imports DevExpress.XtraCharts
Imports DevExpress.XtraCharts.Wizard
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Layout
Imports DevExpress.XtraGrid.Views.WinExplorer
Imports velvatix.BO
Imports velvatix.Helper
Imports velvatix.UI.Dashboard
Imports velvatix.UI.Extensions

Namespace Dashboard
Public Class GridLVGadget
    Inherits UCGadget

    Public Sub New(id As String)
        InitializeComponent()
        ' A blank id marks a brand-new gadget, which gets a generated id taken from a fresh GUID's
        ' hash code. Any other id is kept and the gadget is treated as existing.
        If String.IsNullOrWhiteSpace(id) Then
            _gadgetID = Guid.NewGuid().GetHashCode()
            _isNew = True
        Else
            _gadgetID = id
            _isNew = False
        End If

        ' The control name is derived from the id, so id "42" gives the name "G42".
        Me.Name = String.Format("G{0}", _gadgetID)

        Me.LayoutView1.OptionsView.ViewMode = LayoutViewMode.Carousel
        Me.LayoutView1.OptionsCarouselMode.StretchCardToViewHeight = True

        ' Field values use the skin's disabled-control color, which matches the view being made
        ' non-editable in LoadGadget.
        Me.LayoutView1.Appearance.FieldValue.BackColor = SkinHelper.GetCommonSkinColor("DisabledControl")
        Me.LayoutView1.OptionsItemText.TextToControlDistance = 40
    End Sub

    Friend _ShowNavigator As Boolean = False
    Friend _GridLayout As String = String.Empty
    Friend _ImageColumnName As String = String.Empty

    Protected Overrides Sub RestoreSettingFromXML(xmlStr As String)
        MyBase.RestoreSettingFromXML(xmlStr)

        ' If an element is missing, the axis Value is Nothing and Nz falls back to the default, so
        ' older settings without these elements still load.
        Me._ShowNavigator = Helper.StrUtilities.Nz(Me._settings...<_ShowNavigator>.Value, False)
        _GridLayout = Helper.StrUtilities.Nz(Me._settings...<_GridLayout>.Value, String.Empty)
        _ImageColumnName = Helper.StrUtilities.Nz(Me._settings...<_ImageColumnName>.Value, String.Empty)
    End Sub

    Protected Overrides Function SaveSettingsToXML() As XElement
        Dim xs As XElement = MyBase.SaveSettingsToXML()

        xs.SetElementValue(XName.Get("_ShowNavigator"), Me._ShowNavigator)
        xs.SetElementValue(XName.Get("_ImageColumnName"), Me._ImageColumnName)

        ' The layout is captured from the live view at save time, so column or card changes the
        ' user made at runtime are persisted, not the value last restored.
        _GridLayout = GridExtentions.SaveLayoutToString(Me.LayoutView1)
        xs.SetElementValue(XName.Get("_GridLayout"), _GridLayout)

        Return xs
    End Function

    Public Overrides Sub LoadGadget()
        Try
            Me.Cursor = Cursors.WaitCursor()

            ' Settings are read only when none are loaded yet, so a gadget restored earlier keeps
            ' its in-memory settings.
            If _settings Is Nothing Then ReadGadgetSettingFromRFMSC(Me.GadgetID)

            Run()
            LoadDataToGridEx()
            ' Layout restore is isolated: if it fails, only the border is cleared and loading
            ' continues with data bound, translation applied and editing locked.
            Try
                RenderGadget()
            Catch ex As Exception
                LayoutView1.BorderStyle = BorderStyles.NoBorder
            End Try
            GridExtentions.Translate(LayoutView1)

            LayoutView1.OptionsBehavior.AllowAddRows = DefaultBoolean.False
            LayoutView1.OptionsBehavior.AllowDeleteRows = DefaultBoolean.False
            LayoutView1.OptionsBehavior.Editable = False
            ' The configured border goes on the outer panel, while RenderGadget clears the view's
            ' own border so the two are not drawn together.
            GadgetRootPanel.BorderStyle = _borderStyle
        Catch ex As Exception
            TextLogger.Log(ex)
            SendMsg(ex)
        End Try
        ' Sits after the Try block rather than in Finally, so it runs after a caught failure but
        ' not if the handler itself throws.
        Me.Cursor = Cursors.Arrow()
    End Sub

    Private Sub RenderGadget()
        GridExtentions.RestoreLayoutFromString(Me.LayoutView1, _GridLayout)
        Me.LayoutView1.BorderStyle = BorderStyles.NoBorder
        Me.GridControl1.UseEmbeddedNavigator = _ShowNavigator
        Me.GridControl1.EmbeddedNavigator.TextLocation = DevExpress.XtraEditors.NavigatorButtonsTextLocation.Center
    End Sub

    ''' <summary>
    ''' Unlike LoadGadget, this does not re-apply the saved layout, navigator or editing locks; it
    ''' only re-runs the pipeline, rebinds data and re-translates.
    ''' </summary>
    Public Overrides Sub RefreshGadget()
        Try
            Me.Cursor = Cursors.WaitCursor()

            MyBase.RefreshGadget()

            Run()
            LoadDataToGridEx()
            GridExtentions.Translate(LayoutView1)

        Catch ex As Exception
            TextLogger.Log(ex)
            SendMsg(ex)
        End Try
        Me.Cursor = Cursors.Arrow()
    End Sub

    Private Sub LoadDataToGridEx()
        Dim dt As DataTable
        ' A query definition is used only when no template is set. With a template, or with
        ' neither set, data comes from the display range.
        If String.IsNullOrWhiteSpace(_template) AndAlso Not String.IsNullOrEmpty(_qdID) Then
            dt = ReadQDData()
        Else
            dt = ReadData(Me.DataRange, False)
        End If
        ' When an image column is named, its name is wrapped in anchors, so "Photo" is passed as
        ' "^Photo$". An empty name binds the table unchanged.
        GridControl1.DataSource = If(String.IsNullOrEmpty(_ImageColumnName), dt, BO.DataTableDecorator.AddImageColumns(dt, "^" & _ImageColumnName & "$"))
    End Sub

    Private Sub LayoutView1_PopupMenuShowing(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.PopupMenuShowingEventArgs)
        GridExtentions.GridView_PopupMenuShowing(sender, e)

    End Sub


    Private Sub LayoutView1_FocusedRowChanged(sender As Object, e As FocusedRowChangedEventArgs) Handles LayoutView1.FocusedRowChanged
        ' Ignores focus changes that fire before settings are loaded or while the view is empty,
        ' such as during initial binding.
        If Me._settings Is Nothing OrElse Me.LayoutView1 Is Nothing OrElse Me.LayoutView1.RowCount = 0 Then Return

        If Not String.IsNullOrWhiteSpace(_selectCommand) Then
            Dim currentSelectedObj = Me.LayoutView1.GetFocusedRow()

            If currentSelectedObj Is Nothing Then Return
            ' The focused row is flattened into name/value pairs so the select command can use
            ' that row's values.
            Dim dic As Dictionary(Of String, String) = BO.BOFactory.Obj2Dictionary(currentSelectedObj)
            PrepareAndRunCommand(_selectCommand, dic)
        End If
    End Sub
End Class

#Region "Gadget Layout Item"
Public Class GridLVGadgetLayoutItem
    Inherits GadgetLayoutItem

    Protected Overrides Function GetGadgetIcon() As Image
        Return BO.ResourceProxy.GetImg("miniVisual")
    End Function

    Protected Overrides Function GetGadgetName() As String
        Return SatResourceProxy.ResStr("LayoutView Gadget")
    End Function

    Friend Function GetGadget() As GridLVGadget
        Return TryCast(Me.controlCore, GridLVGadget)
    End Function

    ''' <summary>
    ''' Null-safe access: it reads False when no GridLVGadget is hosted, and the setter then does
    ''' nothing.
    ''' </summary>
    Public Property ShowNavigator() As Boolean
        Get
            Dim gg = GetGadget()
            If gg Is Nothing Then Return False
            Return gg._ShowNavigator
        End Get
        Set(ByVal value As Boolean)
            Dim gg = GetGadget()
            If gg Is Nothing Then Return

            ' Only the field changes here. The navigator is actually shown or hidden when
            ' RenderGadget runs during the next LoadGadget.
            If gg._ShowNavigator = value Then Return
            gg._ShowNavigator = value
        End Set
    End Property

End Class

#End Region
End Namespace
