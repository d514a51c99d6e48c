' Provides a DevExpress search lookup editor for one cell described by a CellInfo. The drop-down
' list comes from one of three sources: the cell's item list, a query built from the cell's lookup
' tag, or an info list found by lookup code. Instances come from CreateCombo. RestoreSettings then
' reloads saved fields from XML, and SettingsAfterRestoring builds the data source, the Plus
' button, the layout icon and the popup grid options from those fields. Popup width, height and
' compressed grid layout are cached in fields: they are read from the parent grid's column editor
' on first show, handed back to that grid on close, and persisted by SaveSettings. Value changes
' go to the enclosing UserForm only when the editor is not inside a velvatixGrid, and the Plus
' button sends a create command through the enclosing UCBase.
Imports DevExpress.XtraEditors.Repository
Imports velvatix.BO.Forms
Imports velvatix.Helper
Imports System.ComponentModel
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Drawing
Imports DevExpress.XtraEditors.Popup
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports velvatix.UI.Extensions
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraLayout
Imports velvatix.BO

Namespace Forms
    Public Class velvatixCombo
        Inherits DevExpress.XtraEditors.SearchLookUpEdit
        Implements IpbsEditor

        ''' <summary>
        ''' Reached only through CreateCombo, which rejects Nothing. The name is "cbo" followed by
        ''' the mapped field, falling back to the cell address through Nz; for example, a mapped
        ''' field "Customer" gives "cboCustomer". The null text and prompt are emptied so that an
        ''' empty value shows a blank box.
        ''' </summary>
        Private Sub New(ByVal info As CellInfo)
            MyBase.New()
            Name = String.Format("cbo{0}", StrUtilities.Nz(info.MappedToField, info.CellAddress))
            Me.Value = info.Text
            _myCellInfo = info
            Properties.NullText = String.Empty
            Properties.NullValuePrompt = String.Empty
        End Sub

        Private Sub Editor_Load()
        End Sub

        ''' <summary>
        ''' Adds a Plus button only when NewCommand yields text and no Plus button exists yet, so
        ''' repeated calls from the NewCommand setter and SettingsAfterRestoring never stack
        ''' buttons. Nothing here removes a button, so clearing the command later leaves an existing
        ''' one in place.
        ''' </summary>
        Private Sub AddEditorButtons()
            If Not String.IsNullOrEmpty(Me.NewCommand) Then
                If (From b As EditorButton In Properties.Buttons Where b.Kind = ButtonPredefines.Plus).Count = 0 Then
                    Properties.Buttons.Add(New EditorButton(ButtonPredefines.Plus))
                End If
            End If
        End Sub
        ''' <summary>
        ''' Only acts when the direct parent is a LayoutControl, so Parent must already be set when
        ''' this runs. The cell's icon is placed on the layout item left of the text, 10 pixels
        ''' away.
        ''' </summary>
        Private Sub AddIcon()
            Dim lc As LayoutControl = TryCast(Parent, LayoutControl)
            If lc IsNot Nothing Then
                Dim itm As LayoutControlItem = lc.GetItemByControl(Me)
                If itm IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(MyCellinfo.IconName) Then
                    itm.Image = ResourceProxy.GetImg(MyCellinfo.IconName, Nothing)
                    itm.ImageAlignment = System.Drawing.ContentAlignment.MiddleLeft
                    itm.ImageToTextDistance = 10
                End If
            End If
        End Sub

        ''' <summary>
        ''' Chooses the list source in priority order. First, when the _lookupCode field is empty
        ''' and the cell has items, the item list is used. Otherwise a non-empty lookup tag wins,
        ''' even over a set lookup code. Only after that does the lookup code apply. If none
        ''' applies, DataSource and members stay as they were. Branches 1 and 3 use the
        ''' DisplayMember/ValueMember getters with their defaults, while branch 2 derives the
        ''' members from the query's columns.
        ''' </summary>
        Private Sub SetupDisplayMember()
            Me.BeginUpdate()
            If String.IsNullOrEmpty(_lookupCode) AndAlso MyCellinfo.Items IsNot Nothing Then
                '1- Lookup from info list    
                Properties.DataSource = MyCellinfo.Items
                TextLogger.Debug("Assign list of items to lookup datasource")
                Properties.DisplayMember = Me.DisplayMember
                Properties.ValueMember = Me.ValueMember
            Else
                ' Remembering the tag lets UpdateControlValue skip reloading the same query.
                If Not String.IsNullOrEmpty(MyCellinfo.CurrentLookupTag) Then
                    '2- Setup ValueMemember and DisplayMember from XLB_EB_TAG
                    _currentLookupTag = MyCellinfo.CurrentLookupTag
                    Dim dt As DataTable = ReadDataTableFrom_XLB_EB_Tag(MyCellinfo.CurrentLookupTag)
                    Properties.DataSource = dt
                    Dim _cols As Dictionary(Of String, Integer) = dt.MyColumnHeaders()
                    TextLogger.Debug("Assign datatable to lookup datasource")
                    ' Unless parameters override them, the first column is the value and the
                    ' second is the display. For example, columns Code, Name give value Code and
                    ' display Name, while a single column Code serves as both.
                    If _cols.Count > 1 Then
                        Properties.DisplayMember = Nz(MyCellinfo.GetParamValue("DisplayMember"), _cols.Keys(1))
                    Else
                        Properties.DisplayMember = Nz(MyCellinfo.GetParamValue("DisplayMember"), _cols.Keys(0))
                    End If
                    Properties.ValueMember = Nz(MyCellinfo.GetParamValue("ValueMember"), _cols.Keys(0))
                    ' Trimming runs after ValueMember is chosen, so a column named by a parameter
                    ' override is the one trimmed.
                    TrimColumn(dt, Properties.ValueMember)
                Else
                    If Not String.IsNullOrEmpty(_lookupCode) Then
                        '3 lookup from QD 

                        Dim lookuplist = LinkSources.DetectInfoListBySourceCode(LookupCode)
                        Properties.DataSource = lookuplist
                        TextLogger.Debug("Assign info list '{0}' to lookup datasource", LookupCode)
                        Properties.DisplayMember = Me.DisplayMember
                        Properties.ValueMember = Me.ValueMember
                    End If
                End If

            End If
            ' Re-resolves the current value's text against the newly assigned list inside the
            ' update bracket.
            Me.UpdateDisplayText()
            Me.EndUpdate()
        End Sub

#Region "Properties"

#Region "Property NewCommand"
        Private _newCommand As String = String.Empty
        ''' <summary>
        ''' An explicitly set command wins; otherwise the cell's short command for new is used. The
        ''' setter turns Nothing into empty and reacts only to real changes.
        ''' </summary>
        Public Property NewCommand As String
            Get
                If Not String.IsNullOrEmpty(_newCommand) Then Return _newCommand
                Return MyCellinfo.GetShortCommandForNew
            End Get
            Set(ByVal value As String)
                value = Nz(value, String.Empty)
                If Not _newCommand = value Then
                    _newCommand = value
                    AddEditorButtons()
                End If
            End Set
        End Property
#End Region

#Region "Property ValueMember"
        Private _valueMember As String = String.Empty

        ''' <summary>
        ''' When unset, the getter falls back to the "ValueMember" parameter and then to "Code". The
        ''' setter writes straight through to Properties.
        ''' </summary>
        Public Property ValueMember As String
            Get
                If String.IsNullOrEmpty(_valueMember) Then
                    'return the value defined in EB_TAG
                    Return Nz(MyCellinfo.GetParamValue("ValueMember"), "Code")
                Else
                    Return _valueMember
                End If
            End Get
            Set(ByVal value As String)
                value = Nz(value, String.Empty)
                Dim bc As Boolean = _valueMember <> value
                If bc Then
                    _valueMember = value
                    Properties.ValueMember = value
                End If
            End Set
        End Property
#End Region

#Region "Property DisplayMember"
        Friend _displayMember As String = String.Empty

        ''' <summary>
        ''' When unset, the getter falls back to the "DisplayMember" parameter and then to
        ''' "Description". The setter writes straight through to Properties.
        ''' </summary>
        Public Property DisplayMember As String
            Get
                If String.IsNullOrEmpty(_displayMember) Then
                    'return the value defined in EB_TAG
                    Return Nz(MyCellinfo.GetParamValue("DisplayMember"), "Description")
                Else
                    Return _displayMember
                End If
            End Get
            Set(ByVal value As String)
                value = Nz(value, String.Empty)
                Dim bc As Boolean = _displayMember <> value
                If bc Then
                    _displayMember = value
                    Properties.DisplayMember = value
                End If
            End Set
        End Property
#End Region

#Region "Property LookupCode"
        Friend _lookupCode As String = String.Empty
        ''' <summary>
        ''' code for looking up data for list of values or search...
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property LookupCode As String
            Get
                If Not String.IsNullOrEmpty(_lookupCode) Then Return _lookupCode
                Return MyCellinfo.LookupCode
            End Get
            Set(ByVal value As String)
                value = Nz(value, String.Empty)
                If _lookupCode <> value Then
                    _lookupCode = value
                    _popupLayout = String.Empty
                    SetupDisplayMember()
                End If
            End Set
        End Property
#End Region

#End Region

#Region "Events"

        ''' <summary>
        ''' Tells the enclosing UserForm which editor took focus.
        ''' </summary>
        Protected Overrides Sub OnEnter(ByVal e As System.EventArgs)
            MyBase.OnEnter(e)
            Dim p As UserForm = Me.GetParent(Of UserForm)()
            If p IsNot Nothing Then p.EnterEditor(Me)
        End Sub

        ''' <summary>
        ''' F5 opens the popup when any button is visible. Both F5 and Enter return without reaching
        ''' the base handler. Enter moves focus to the next control only while the popup is closed.
        ''' </summary>
        Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
            If e.KeyCode = Keys.F5 AndAlso Properties.Buttons.VisibleCount > 0 Then
                If Not IsPopupOpen Then
                    Me.ShowPopup()
                End If
                Return
            End If

            If e.KeyCode = Keys.Enter Then
                If Not IsPopupOpen Then
                    Dim p As UserForm = Me.GetParent(Of UserForm)()
                    If p IsNot Nothing Then p.SelectNextControl(Me, True, True, True, True)
                End If
                Return
            End If

            MyBase.OnKeyDown(e)
        End Sub


        ''' <summary>
        ''' Inside a velvatixGrid the form is not notified. Only standalone editors submit their
        ''' value.
        ''' </summary>
        Protected Overrides Sub OnEditValueChanged()
            ' The submit happens before the base class raises its own change notification.
            Dim p As velvatixGrid = Me.GetParent(Of velvatixGrid)()
            If p Is Nothing Then
                Dim f As UserForm = Me.GetParent(Of UserForm)()
                If f IsNot Nothing Then f.SubmitValue(Me)
            End If
            MyBase.OnEditValueChanged()
        End Sub
#Region "popup"
        ''' <summary>
        ''' A width or height of 0 means the popup size is not known yet. _popupLayout holds the
        ''' grid layout in compressed form.
        ''' </summary>
        Private _width As Integer, _height As Integer, _popupLayout As String

        ''' <summary>
        ''' On first show, finds the grid column whose sample cell info equals this editor's cell
        ''' info and copies that column editor's size and layout. Any exception during that lookup
        ''' is swallowed, leaving the defaults.
        ''' </summary>
        Protected Overrides Sub OnPopupShown()
            If _width = 0 OrElse _height = 0 Then
                'read property from grid
                Try
                    Dim iPopup As IGridPopupControl = Me.Properties
                    If iPopup IsNot Nothing Then
                        Dim g As velvatixGrid = Me.GetParent(Of velvatixGrid)()
                        If g IsNot Nothing Then
                            For Each fld As ColumnInfo In g.MyGridInfo.Columns
                                If Me.MyCellinfo.Equals(fld.SampleCellInfo) Then
                                    Dim colName As String = fld.ColumnName
                                    Dim popupControl As IGridPopupControl = TryCast(g.GridView1.Columns(fld.ColumnName).ColumnEdit, IGridPopupControl)
                                    If popupControl IsNot Nothing Then
                                        _width = popupControl.Width
                                        _height = popupControl.Height
                                        _popupLayout = popupControl.Layout
                                    End If
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                Catch ex As Exception
                End Try
            End If
            Dim form As PopupSearchLookUpEditForm = DirectCast(CType(Me, DevExpress.Utils.Win.IPopupControl).PopupWindow, PopupSearchLookUpEditForm)
            'maintain the sizing of popup
            form.MinimumSize = New System.Drawing.Size(400, 300)
            ' Enforces at least 400x300. For example, a stored 350x500 becomes 400x500, and an
            ' unknown 0x0 becomes 400x300.
            form.Size = New System.Drawing.Size(Math.Max(_width, form.MinimumSize.Width), Math.Max(_height, form.MinimumSize.Height))
            Dim gridView = Properties.View

            Try
                TextLogger.Debug("restore layout for combobox {0}", GetValueID)


                ' A saved layout is decompressed and restored, and the row-style and group-row
                ' drawing handlers are attached. OnPopupClosed removes them again, so they do not
                ' pile up over repeated openings. Without a saved layout, the view is decorated as
                ' an info selector instead.
                If Not String.IsNullOrWhiteSpace(_popupLayout) Then
                    gridView.RestoreLayoutFromString(Compressor.Decompress(_popupLayout))
                    'allow other events to fire
                    AddHandler gridView.RowStyle, AddressOf GridExtentions.GridView1_RowStyle
                    AddHandler gridView.CustomDrawGroupRow, AddressOf GridExtentions.GridView1_CustomDrawGroupRow

                Else
                    Decorate_As_InfoSelector(gridView)
                End If
                ' Turning off auto width after either path keeps the restored column widths.
                gridView.OptionsView.ColumnAutoWidth = False
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Captures the final popup size and the compressed grid layout, detaches the drawing
        ''' handlers, and hands the settings to the parent grid for the matching column.
        ''' OnPopupShown reads them back from there for that column.
        ''' </summary>
        Protected Overrides Sub OnPopupClosed(ByVal closeMode As PopupCloseMode)
            MyBase.OnPopupClosed(closeMode)
            Dim form As PopupSearchLookUpEditForm = DirectCast(CType(Me, DevExpress.Utils.Win.IPopupControl).PopupWindow, PopupSearchLookUpEditForm)
            If form Is Nothing Then Return
            _width = form.Size.Width
            _height = form.Size.Height
            Dim gridView = Properties.View
            _popupLayout = Compressor.Compress(gridView.SaveLayoutToString())
            'exclude sub to events
            RemoveHandler gridView.RowStyle, AddressOf GridExtentions.GridView1_RowStyle
            RemoveHandler gridView.CustomDrawGroupRow, AddressOf GridExtentions.GridView1_CustomDrawGroupRow
            Dim g As velvatixGrid = Me.GetParent(Of velvatixGrid)()
            If g IsNot Nothing Then
                For Each fld As ColumnInfo In g.MyGridInfo.Columns
                    If Me.MyCellinfo.Equals(fld.SampleCellInfo) Then
                        Dim colName As String = fld.ColumnName
                        g.SavePopupSettings(colName, _width, _height, _popupLayout)
                        Exit For
                    End If
                Next
            End If

        End Sub

        ''' <summary>
        ''' Builds command arguments from NewCommand and adds action=Create unless the command
        ''' already names an action. The editing status is kept before the command is sent, and the
        ''' callback resumes it with the command's string output.
        ''' </summary>
        Protected Overrides Sub OnClickButton(ByVal buttonInfo As EditorButtonObjectInfoArgs)
            If buttonInfo.Button.Kind = ButtonPredefines.Plus Then
                Dim cmdArgs As New velvatixCmdArgs(NewCommand)
                Dim Dic As Dictionary(Of String, String) = cmdArgs.GetNonEmptyDictionary
                If Not Dic.ContainsKey("action") Then Dic.Add("action", "Create")
                cmdArgs._RelatedData = Dic
                Dim p As UCBase = Me.GetParent(Of UCBase)()
                If p IsNot Nothing Then
                    p.KeepEditingStatus(Me)
                    p.SendCmd(cmdArgs, Sub() p.ResumeEditingStatus(cmdArgs.GetOutputVariable(Of String)()))
                End If
            Else
                ' The drop-down button opens the list as usual.
                MyBase.OnClickButton(buttonInfo)
            End If
        End Sub

        ''' <summary>
        ''' Each cell of the column goes through StrUtilities.DNz with an empty default and then
        ''' TrimEnd; for example, "A01  " becomes "A01". The table is changed in place.
        ''' </summary>
        Friend Shared Sub TrimColumn(ByVal dt As DataTable, ByVal columnName As String)
            For Each rw As DataRow In dt.Rows
                rw.Item(columnName) = StrUtilities.DNz(rw.Item(columnName), String.Empty).TrimEnd()
            Next
        End Sub
        ''' <summary>
        ''' Converts the tag into a query definition, then runs it into a DataTable.
        ''' </summary>
        Friend Shared Function ReadDataTableFrom_XLB_EB_Tag(ByVal XLB_Comment As String) As DataTable
            Dim Qry As SQLBuilder.QD = FlexelReporter.Tag2QD(XLB_Comment)
            Dim dt As DataTable = FlexelReporter.QD2Datatable(Qry)
            Return dt
        End Function
#End Region
#End Region

#Region "Interface IpbsEditordata"

        Private _myCellInfo As CellInfo
        Private _currentLookupTag As String = String.Empty

        ''' <summary>
        ''' The getter lazily falls back to the repository item's _cellInfo, which covers editors
        ''' created through the public constructor. The setter carries the previous TemplateFormula
        ''' onto the new info, overwriting the new info's own value; with no previous info, that
        ''' value is an empty string.
        ''' </summary>
        Public Property MyCellinfo As CellInfo Implements IpbsEditor.MyCellinfo
            Get
                If _myCellInfo Is Nothing AndAlso Properties IsNot Nothing Then
                    _myCellInfo = Properties._cellInfo
                End If
                Return _myCellInfo
            End Get
            Set(value As CellInfo)
                If value IsNot Nothing Then
                    Dim templateFormula As String = String.Empty
                    If _myCellInfo IsNot Nothing Then
                        templateFormula = _myCellInfo.TemplateFormula
                    End If
                    _myCellInfo = value
                    _myCellInfo.TemplateFormula = templateFormula
                Else
                    _myCellInfo = Nothing
                End If

            End Set
        End Property

        ''' <summary>
        ''' Reads the field rather than the property, so the repository fallback does not apply
        ''' here. Without info it returns ToString.
        ''' </summary>
        Public Function GetValueID() As String Implements IpbsEditor.GetValueID
            If _myCellInfo Is Nothing Then Return ToString()
            Return CType(_myCellInfo, ExcelUIInfo).Name
        End Function

        Public Property Editable As Boolean Implements IpbsEditor.Editable
            Get
                Return Not Properties.ReadOnly
            End Get
            Set(value As Boolean)
                Properties.ReadOnly = Not value
            End Set
        End Property
        ''' <summary>
        ''' Writes the backing fields, not the getters, so defaults derived from the cell info are
        ''' not persisted. SuperTip is written only when one exists.
        ''' </summary>
        Public Function SaveSettings() As System.Xml.Linq.XElement Implements IpbsEditor.SaveSettings
            Dim settingXML = <velvatixControl id=<%= GetValueID() %> type=<%= Me.GetType() %> name=<%= MyCellinfo.CellAddress %> mappedto=<%= MyCellinfo.MappedToField %>></velvatixControl>
            With settingXML
                .SetElementValue("_popupLayout", _popupLayout)
                .SetElementValue("_width", _width)
                .SetElementValue("_height", _height)
                .SetElementValue("Appearance", Properties.Appearance.SaveAppearanceToString(GetValueID()))
                .SetElementValue("AppearanceFocused", Properties.AppearanceFocused.SaveAppearanceToString(GetValueID()))
                .SetElementValue("LookupCode", _lookupCode)
                .SetElementValue("DisplayMember", _displayMember)
                .SetElementValue("ValueMember", _valueMember)
                .SetElementValue("NewCommand", _newCommand)
                Dim ts As SuperToolTip = MyBase.SuperTip
                If ts IsNot Nothing Then
                    .SetElementValue("SuperTip", ts.SaveToolTipToString)
                End If
            End With
            Return settingXML
        End Function

        ''' <summary>
        ''' Descendants(...).Value yields the first match's value, or Nothing when the element is
        ''' absent, in which case Nz keeps the current field. A missing size therefore becomes 0,
        ''' which makes OnPopupShown ask the grid again. Fields are set directly, bypassing the
        ''' setters, so SettingsAfterRestoring must run afterwards to rebuild the data source and
        ''' buttons.
        ''' </summary>
        Public Sub RestoreSettings(settingXML As System.Xml.Linq.XElement) Implements IpbsEditor.RestoreSettings
            Dim _apperanceInString As String = Nz(settingXML.Descendants("Appearance").Value, String.Empty)
            If Not String.IsNullOrEmpty(_apperanceInString) Then
                Properties.Appearance.AssignInternal(_apperanceInString.RestoreAppearanceLabelControl)
            End If
            Dim _apperanceFocusedInString As String = Nz(settingXML.Descendants("AppearanceFocused").Value, String.Empty)
            If Not String.IsNullOrEmpty(_apperanceFocusedInString) Then
                Properties.AppearanceFocused.AssignInternal(_apperanceFocusedInString.RestoreAppearanceLabelControl)
            End If

            _width = Nz(settingXML.Descendants("_width").Value, 0).ToInteger
            _height = Nz(settingXML.Descendants("_height").Value, 0).ToInteger
            _popupLayout = Nz(settingXML.Descendants("_popupLayout").Value, String.Empty)
            _displayMember = Nz(settingXML.Descendants("DisplayMember").Value, Me._displayMember)
            _valueMember = Nz(settingXML.Descendants("ValueMember").Value, Me._valueMember)
            _lookupCode = Nz(settingXML.Descendants("LookupCode").Value, Me._lookupCode)
            _newCommand = Nz(settingXML.Descendants("NewCommand").Value, Me._newCommand)
            Dim ts As String = Nz(settingXML.Descendants("SuperTip").Value, String.Empty)
            Dim t As SuperToolTip = ts.RestoreToolTipFromString
            If t IsNot Nothing Then
                MyBase.SuperTip = t
            End If
        End Sub

        Public Function TextVisible() As Boolean Implements IpbsEditor.TextVisible
            Return True
        End Function

        ''' <summary>
        ''' Reads EditValue as a string with an empty default, and writes Nothing as an empty
        ''' string.
        ''' </summary>
        Public Overloads Property Value As String Implements IpbsEditor.Value
            Get
                Return StrUtilities.DNz(MyBase.EditValue, String.Empty)
            End Get
            Set(value As String)
                MyBase.EditValue = Nz(value, String.Empty)
            End Set
        End Property

        ''' <summary>
        ''' Refreshes visibility, value, colour and validation icon from the cell info. The query
        ''' reloads only when the lookup tag differs from the last one loaded.
        ''' </summary>
        Public Sub UpdateControlValue() Implements IpbsEditor.UpdateControlValue
            Me.SetVisibilityBaseOnConditionalFormat(MyCellinfo)
            Me.Value = MyCellinfo.Text
            If Not String.IsNullOrEmpty(MyCellinfo.CurrentLookupTag) AndAlso MyCellinfo.CurrentLookupTag <> _currentLookupTag Then
                _currentLookupTag = MyCellinfo.CurrentLookupTag
                Dim dt As DataTable = ReadDataTableFrom_XLB_EB_Tag(MyCellinfo.CurrentLookupTag)
                ' The members follow the new query's columns, as in SetupDisplayMember.
                Dim _cols As Dictionary(Of String, Integer) = dt.MyColumnHeaders()
                ' Math.Min picks the second column when there are at least two and the first when
                ' there is one; for example, 3 columns give index 1, and 1 column gives index 0.
                Properties.DisplayMember = Nz(MyCellinfo.GetParamValue("DisplayMember"), _cols.Keys(Math.Min(1, _cols.Count - 1)))
                Properties.ValueMember = Nz(MyCellinfo.GetParamValue("ValueMember"), _cols.Keys(0))
                TrimColumn(dt, Properties.ValueMember) ''remove trailing space to avoid error
                Properties.DataSource = dt
            End If

            If MyCellinfo.HavingNewConditionalFormat Then
                Properties.Appearance.ForeColor = MyCellinfo.ForeColor
            End If

            Me.ShowValidationIcon(MyCellinfo)
        End Sub

        ''' <summary>
        ''' Rebuilds the derived state from the restored fields and sets the popup grid options: the
        ''' search is cleared on close, and column widths are fixed with rows auto-sized.
        ''' </summary>
        Public Sub SettingsAfterRestoring() Implements IpbsEditor.SettingsAfterRestoring
            Me.EnterMoveNextControl = True
            SetupDisplayMember()
            AddEditorButtons()
            AddIcon()
            Dim gridview = Properties.View
            If gridview IsNot Nothing Then
                gridview.OptionsFind.ClearFindOnClose = True
                gridview.OptionsView.ColumnAutoWidth = False
                gridview.OptionsView.RowAutoHeight = True
                AddHandler gridview.PopupMenuShowing, AddressOf GridView_PopupMenuShowing
            End If
        End Sub
#End Region

#Region "Constructor"

        ''' <summary>
        ''' Registers riCombo once per type before any instance exists, so the "riCombo" editor type
        ''' name can be resolved.
        ''' </summary>
        Shared Sub New()
            riCombo.Register()
        End Sub

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Returns Nothing for Nothing info instead of building an editor.
        ''' </summary>
        Public Shared Function CreateCombo(info As CellInfo) As velvatixCombo
            If info Is Nothing Then Return Nothing
            Dim tb As New velvatixCombo(info)
            tb.Editor_Load()
            Return tb
        End Function

#End Region

#Region "Override"
        ''' <summary>
        ''' Must match the name under which riCombo is registered.
        ''' </summary>
        Public Overrides ReadOnly Property EditorTypeName() As String
            Get
                Return "riCombo"
            End Get
        End Property
        ''' <summary>The registered repository item of this editor (EditorTypeName).</summary>
        Protected Overrides Function CreateRepositoryItem() As DevExpress.XtraEditors.Repository.RepositoryItem
            Return New riCombo
        End Function

        ''' <summary>
        ''' Shadows Properties with the riCombo type. TryCast gives Nothing if the base properties
        ''' are of another type.
        ''' </summary>
        <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
        Public Shadows ReadOnly Property Properties() As riCombo
            Get
                Return TryCast(MyBase.Properties, riCombo)
            End Get
        End Property
#End Region
    End Class

End Namespace
