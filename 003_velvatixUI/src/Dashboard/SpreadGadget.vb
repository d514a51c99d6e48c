Imports System.ComponentModel
Imports velvatix.UI.Extensions

Namespace Dashboard
Public Class SpreadGadget
#Region "variables and properties"

    Friend _visibleSheets As String = String.Empty
    ''' <summary>
    ''' Defaults to True, so a gadget whose saved settings lack a _readOnly element comes up
    ''' read-only; RestoreSettingFromXML overwrites it and copies it to the control.
    ''' </summary>
    Private _isReadonly As Boolean = True
    Friend _showFormula As Boolean

#End Region
#Region "Constructors"

    ''' <summary>
    ''' A blank or whitespace id marks a gadget that has not been saved yet, and the gadget gets a
    ''' generated id; any other id is taken as an existing gadget.
    ''' </summary>
    Public Sub New(id As String)
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        If String.IsNullOrWhiteSpace(id) Then
            ' GetHashCode returns an Integer, which can be negative, so a new gadget's Name can
            ' read like "G-12345".
            _gadgetID = Guid.NewGuid.GetHashCode()
            _isNew = True
        Else
            _gadgetID = id
            _isNew = False
        End If
        ' The control name is derived from the id, so two gadgets with the same id get the same
        ' Name.
        Me.Name = String.Format("G{0}", _gadgetID)
        ' The user-defined functions are registered on the document once, at construction, before
        ' any workbook is loaded into it.
        Call Spread.RegisterUDF.RegisterFunction(Me._Spread.Document)
    End Sub

#End Region
#Region "Settings"

    ''' <summary>
    ''' Extends the base XML with the spreadsheet view options, read from the live control rather
    ''' than from cached fields, so changes made through the property grid are saved.
    ''' SetElementValue adds each element or replaces it if present. Enums are stored as their
    ''' integer values. Booleans pass through CInt, so True is written as -1 and False as 0.
    ''' </summary>
    Protected Overrides Function SaveSettingsToXML() As System.Xml.Linq.XElement
        Dim xe = MyBase.SaveSettingsToXML()
        xe.SetElementValue("_readOnly", _Spread.ReadOnly)
        xe.SetElementValue("_VerticalScrollbarVisibility", CInt(_Spread.Options.VerticalScrollbar.Visibility))
        xe.SetElementValue("_HorizontalScrollbarVisibility", CInt(_Spread.Options.HorizontalScrollbar.Visibility))
        xe.SetElementValue("_TabSelectorVisibility", CInt(_Spread.Options.TabSelector.Visibility))
        xe.SetElementValue("ShowColumnHeaders", CInt(_Spread.Options.View.ShowColumnHeaders))
        xe.SetElementValue("ShowRowHeaders", CInt(_Spread.Options.View.ShowRowHeaders))
        Return xe
    End Function
    ''' <summary>
    ''' _settings is read only after the base restore has run. Each element falls back to the second
    ''' Nz argument when it is missing: read-only and both headers default to True, and scrollbars
    ''' and tab selector default to 0. The stored "-1" for a header converts back to True, because a
    ''' numeric string is nonzero.
    ''' </summary>
    Protected Overrides Sub RestoreSettingFromXML(xmlStr As String)
        MyBase.RestoreSettingFromXML(xmlStr)
        _isReadonly = Helper.StrUtilities.Nz(_settings...<_readOnly>.Value, CStr(True))
        ' Both the field and the control get the restored value, while later property-grid edits
        ' change only the control.
        _Spread.ReadOnly = _isReadonly
        _Spread.Options.VerticalScrollbar.Visibility = Helper.StrUtilities.Nz(_settings...<_VerticalScrollbarVisibility>.Value, CStr(0))
        _Spread.Options.HorizontalScrollbar.Visibility = Helper.StrUtilities.Nz(_settings...<_HorizontalScrollbarVisibility>.Value, CStr(0))
        _Spread.Options.TabSelector.Visibility = Helper.StrUtilities.Nz(_settings...<_TabSelectorVisibility>.Value, CStr(0))
        _Spread.Options.View.ShowColumnHeaders = Helper.StrUtilities.Nz(_settings...<ShowColumnHeaders>.Value, CStr(True))
        _Spread.Options.View.ShowRowHeaders = Helper.StrUtilities.Nz(_settings...<ShowRowHeaders>.Value, CStr(True))

    End Sub

#End Region
#Region "Public functions"

    ''' <summary>
    ''' Settings are fetched by GadgetID only when none are loaded yet, so a second LoadGadget
    ''' reuses them. Errors are logged and reported, not rethrown. The cursor reset sits after the
    ''' Try block, so it also runs after a caught exception.
    ''' </summary>
    Public Overrides Sub LoadGadget()
        Try
            Me.Cursor = Cursors.WaitCursor
            If _settings Is Nothing Then
                ReadGadgetSettingFromRFMSC(GadgetID)
            End If
            Me.GadgetRootPanel.BorderStyle = _borderStyle
            ' The border is applied to the outer root panel, and the inner sheet is kept
            ' borderless so the two borders do not double up.
            _Spread.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
            ReloadXls()
        Catch ex As Exception
            Helper.TextLogger.Log(ex)
            SendMsg(ex)
        End Try
        Me.Cursor = Cursors.Arrow
    End Sub
    ''' <summary>
    ''' Same flow as LoadGadget, except that it calls the base refresh instead of reading settings,
    ''' then rebuilds the sheet content.
    ''' </summary>
    Public Overrides Sub RefreshGadget()
        Try
            Me.Cursor = Cursors.WaitCursor
            MyBase.RefreshGadget()
            _Spread.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
            ReloadXls()
        Catch ex As Exception
            Helper.TextLogger.Log(ex)
            SendMsg(ex)
        End Try
        Me.Cursor = Cursors.Arrow
    End Sub

#End Region
#Region "Private functions"

    ''' <summary>
    ''' Order matters: Run has to fill _xls before LoadXls reads it. Otherwise the sheet would show
    ''' the previous data.
    ''' </summary>
    Private Sub ReloadXls()
        Run() 'run command to reload data in _xls
        _Spread.LoadXls(_xls)
    End Sub

#End Region
#Region "Private Subs"

    ''' <summary>
    ''' Any cell whose Locked flag is set refuses editing, whether or not the worksheet itself is
    ''' protected.
    ''' </summary>
    Private Sub _Spread_CellBeginEdit(ByVal sender As System.Object, ByVal e As DevExpress.XtraSpreadsheet.SpreadsheetCellCancelEventArgs) Handles _Spread.CellBeginEdit
        Dim CellViewInformation As DevExpress.Spreadsheet.Cell = e.Cell
        If CellViewInformation.Protection.Locked Then e.Cancel = True
    End Sub

    ''' <summary>
    ''' Runs after every load, including each ReloadXls, so the cleanup is applied again to freshly
    ''' loaded data.
    ''' </summary>
    Private Sub _Spread_DocumentLoaded(ByVal sender As Object, e As System.EventArgs) Handles _Spread.DocumentLoaded
        Me._Spread.Remove_XLL_Prefix()
    End Sub

    Private Sub _Spread_HyperlinkClick(sender As Object, e As DevExpress.XtraSpreadsheet.HyperlinkClickEventArgs) Handles _Spread.HyperlinkClick
        ' Only links with no in-workbook target range are handled here. Links to a cell range keep
        ' the control's default navigation because Handled stays False.
        If e.TargetRange Is Nothing Then
            e.Handled = True
            ' Web addresses open externally. Any other scheme or text is passed on as an
            ' application command, for example a link like the one in the GadgetCode description.
            If e.TargetUri.StartsWith("http://", StringComparison.OrdinalIgnoreCase) OrElse e.TargetUri.StartsWith("https://", StringComparison.OrdinalIgnoreCase) Then
                Process_Launcher.Process_Start(e.TargetUri)
            Else
                PrepareAndRunCommand(e.TargetUri, Nothing)
            End If
        End If
    End Sub

#End Region

End Class


''' <summary>
''' Design-time layout item for the gadget, giving the layout editor its icon and localized display
''' name.
''' </summary>
Public Class SpreadGadgetLayoutItem
    Inherits GadgetLayoutItem
    Protected Overrides Function GetGadgetIcon() As System.Drawing.Image
        Dim img = velvatix.BO.ResourceProxy.GetImg("miniSpread", Nothing)
        Return img
    End Function
    Protected Overrides Function GetGadgetName() As String
        Return Helper.SatResourceProxy.ResStr("Spread Gadget")
    End Function
    ''' <summary>
    ''' Returns Nothing when the hosted control is not a SpreadGadget, for instance before a control
    ''' is attached.
    ''' </summary>
    Friend Function GetGadget() As SpreadGadget
        Return TryCast(MyBase.controlCore, SpreadGadget)
    End Function
End Class

''' <summary>
''' Property-grid wrapper that reads and writes straight through to the wrapped layout item and its
''' live gadget. The numeric prefixes on the Category names set the order of the groups in the grid.
''' </summary>
Public Class SpreadGadgetLayoutItemProperties
    Inherits DevExpress.XtraLayout.BasePropertyGridObjectWrapper
    Protected ReadOnly Property GadgetLayoutItem() As SpreadGadgetLayoutItem
        Get
            Return TryCast(MyBase.WrappedObject, SpreadGadgetLayoutItem)
        End Get
    End Property

    <Category("9.Spread Sheet")>
    Public ReadOnly Property SpreadSheet As DevExpress.XtraSpreadsheet.SpreadsheetControl
        Get
            ' Returns Nothing when the wrapped object is not a SpreadGadget layout item.
            Dim layoutItem = TryCast(MyBase.WrappedObject, SpreadGadgetLayoutItem)
            If layoutItem IsNot Nothing Then
                Return layoutItem.GetGadget()._Spread
            End If
            Return Nothing
        End Get
    End Property

    <System.ComponentModel.Category(".GadgetCode")> _
    <System.ComponentModel.Description("Gadget code is used to identify datasource. So another button gadget can explicitly point out which data is going to be processed. Ex. lanletec://Form?id=ABC&gadget=Grid1 -> send all data of gadget Grid1 to a new form ABC.")> _
    Public Property GadgetCode() As String
        Get
            Return GadgetLayoutItem.GetGadget._gadgetCode
        End Get
        Set(ByVal value As String)
            ' A Nothing from the grid is stored as an empty string, so the gadget code is never
            ' Nothing after an edit.
            GadgetLayoutItem.GetGadget._gadgetCode = Helper.StrUtilities.Nz(value, String.Empty)
        End Set
    End Property

    <System.ComponentModel.Description("The Gadget title")> _
    <System.ComponentModel.Category(".Title")> _
    Public Property Title() As String
        Get
            ' Reading the title with no gadget attached gives an empty string instead of going
            ' through a null gadget.
            If GadgetLayoutItem.GetGadget() Is Nothing Then Return String.Empty
            Return GadgetLayoutItem.GetGadget._title
        End Get
        Set(ByVal value As String)
            GadgetLayoutItem.GetGadget._title = Helper.StrUtilities.Nz(value, String.Empty)
        End Set
    End Property

    <Category("1.Template")>
    <Description("The Gadget Template")>
    <TypeConverter(GetType(TemplateNameConverter))>
    Public Property Template() As String
        Get
            Return GadgetLayoutItem.Template
        End Get
        Set(ByVal value As String)
            GadgetLayoutItem.Template = value
        End Set
    End Property

    ''' <summary>
    ''' The appearance properties below change the live control immediately, and SaveSettingsToXML
    ''' later reads them from that control.
    ''' </summary>
    <Category("3.Appearance")> _
    <Description("The VerticalScrollbar")> _
    Public Property VerticalScrollbar As DevExpress.XtraSpreadsheet.SpreadsheetScrollbarVisibility
        Get
            Return GadgetLayoutItem.GetGadget._Spread.Options.VerticalScrollbar.Visibility
        End Get
        Set(value As DevExpress.XtraSpreadsheet.SpreadsheetScrollbarVisibility)
            GadgetLayoutItem.GetGadget._Spread.Options.VerticalScrollbar.Visibility = value
        End Set
    End Property

    <Category("3.Appearance")> _
    <Description("The HorizontalScrollbar")> _
    Public Property HorizontalScrollbar As DevExpress.XtraSpreadsheet.SpreadsheetScrollbarVisibility
        Get
            Return GadgetLayoutItem.GetGadget._Spread.Options.HorizontalScrollbar.Visibility
        End Get
        Set(value As DevExpress.XtraSpreadsheet.SpreadsheetScrollbarVisibility)
            GadgetLayoutItem.GetGadget._Spread.Options.HorizontalScrollbar.Visibility = value
        End Set
    End Property

    <Category("3.Appearance")> _
    <Description("The TabSelectorStyle")> _
    Public Property TabSelector As DevExpress.XtraSpreadsheet.SpreadsheetElementVisibility
        Get
            Return GadgetLayoutItem.GetGadget._Spread.Options.TabSelector.Visibility
        End Get
        Set(value As DevExpress.XtraSpreadsheet.SpreadsheetElementVisibility)
            GadgetLayoutItem.GetGadget._Spread.Options.TabSelector.Visibility = value
        End Set
    End Property

    <System.ComponentModel.Category("3.Appearance")> _
    <System.ComponentModel.Description("The worksheet ShowColumnHeaders")> _
    Public Property ShowColumnHeaders() As Boolean
        Get
            Return GadgetLayoutItem.GetGadget._Spread.Options.View.ShowColumnHeaders
        End Get
        Set(ByVal value As Boolean)
            GadgetLayoutItem.GetGadget._Spread.Options.View.ShowColumnHeaders = value
        End Set
    End Property

    <System.ComponentModel.Category("3.Appearance")> _
    <System.ComponentModel.Description("The worksheet ShowRowHeaders")> _
    Public Property ShowRowHeaders() As Boolean
        Get
            Return GadgetLayoutItem.GetGadget._Spread.Options.View.ShowRowHeaders
        End Get
        Set(ByVal value As Boolean)
            GadgetLayoutItem.GetGadget._Spread.Options.View.ShowRowHeaders = value
        End Set
    End Property

    <System.ComponentModel.Description("The Gadget border")> _
    <System.ComponentModel.Category("4.Appearance Drawing"), DefaultValueAttribute(DevExpress.XtraEditors.Controls.BorderStyles.NoBorder)> _
    Public Property BorderStyle() As DevExpress.XtraEditors.Controls.BorderStyles
        Get
            Return GadgetLayoutItem.BorderStyle
        End Get
        Set(ByVal value As DevExpress.XtraEditors.Controls.BorderStyles)
            GadgetLayoutItem.BorderStyle = value
        End Set
    End Property

    <System.ComponentModel.Description("The Gadget Readonly")> _
    <System.ComponentModel.Category("3.Appearance")> _
    Public Property IsReadOnly As Boolean
        Get
            Return GadgetLayoutItem.GetGadget._Spread.ReadOnly
        End Get
        Set(value As Boolean)
            ' Sets only the control's ReadOnly and not the gadget's cached field, yet it persists
            ' because saving reads the control's value.
            GadgetLayoutItem.GetGadget._Spread.ReadOnly = value
        End Set
    End Property

    ''' <summary>
    ''' Returns a new wrapper with nothing wrapped, so it does not carry over the current object.
    ''' </summary>
    Public Overrides Function Clone() As DevExpress.XtraLayout.BasePropertyGridObjectWrapper
        Return New SpreadGadgetLayoutItemProperties()
    End Function

End Class

End Namespace
