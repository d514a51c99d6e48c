' Wraps a DevExpress button editor so that it edits one form cell described by a CellInfo, adding
' lookup, calendar, clock, "new" and custom command buttons. The editor's own settings (new
' command, lookup code, multi-value flag) override the cell info's values only when set, and the
' buttons are rebuilt from the merged values. Button clicks, F5 and Enter go to the enclosing
' UserForm or UCBase, which run commands and receive submitted values. Settings round-trip through
' SaveSettings and RestoreSettings, and SettingsAfterRestoring must run afterwards because
' restoring writes the fields without rebuilding buttons.
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors.Mask
Imports DevExpress.XtraEditors
Imports DevExpress.Utils
Imports velvatix.Helper
Imports velvatix.BO
Imports velvatix.BO.Forms
Imports System.Xml.Linq
Imports velvatix.UI.Extensions

Namespace Forms

''' <summary>
''' This is a repository itemBtn with a button
''' refenrece http://www.devexpress.com/Support/Center/Question/Details/Q223078 for read customized control
''' </summary>
''' <remarks></remarks>
Public Class velvatixButtonEdit
    Inherits DevExpress.XtraEditors.ButtonEdit
    Implements IpbsEditor

    ''' <summary>
    ''' An empty string in these backing fields means "use the CellInfo value", so the getters below
    ''' fall back to MyCellinfo.
    ''' </summary>
    Private _newCommand As String = String.Empty
    Friend _lookupCode As String = String.Empty
    ''' <summary>
    ''' Kept as "Y"/"N" text so that empty can mean "not set here", which a Boolean cannot express.
    ''' </summary>
    Private _isMultiValue As String = String.Empty
    Private _urlCommands As New List(Of ColumnURLCommand)
    Private _myCellInfo As CellInfo

    Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Call this function when this control losts its focus
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub SubmitValue()
        ' Outside a grid or tree list the value goes to the owning UserForm and the validation
        ' icon is refreshed; inside one, the text is only reformatted for the cell's data type.
        If (Me.Parent Is Nothing OrElse Not (TypeOf (Me.Parent) Is DevExpress.XtraGrid.GridControl OrElse TypeOf (Me.Parent) Is DevExpress.XtraTreeList.TreeList)) Then
            Dim parent = Me.GetParent(Of UserForm)()
            If (Not parent Is Nothing) Then
                parent.SubmitValue(Me)
            End If


            Me.ShowValidationIcon(MyCellinfo)
        Else
            ' Each Smart type parses the typed text and writes it back in the cell's format; other
            ' data types leave the text untouched.
            If Me.MyCellinfo._cellDataType = CellDataType.Date Then
                Me.Text = (New SmartDate(Me.Text)).ToString(MyCellinfo.Format.Format)
            ElseIf Me.MyCellinfo._cellDataType = CellDataType.Period Then
                Me.Text = (New SmartPeriod(Me.Text)).ToString(MyCellinfo.Format.Format)
            ElseIf Me.MyCellinfo._cellDataType = CellDataType.Time Then
                Me.Text = (New SmartTime(Me.Text)).ToString(MyCellinfo.Format.Format)
            ElseIf Me.MyCellinfo._cellDataType = CellDataType.Float Then
                Me.Text = (New SmartFloat(Me.Text)).Float
            ElseIf Me.MyCellinfo._cellDataType = CellDataType.Number Then
                Me.Text = MyCellinfo.Parse(Me.Text)
            End If
        End If
    End Sub

    Protected Overrides Sub OnCreateControl()
        ' In the designer the base creation step is skipped.
        If (Me.DesignMode) Then
            Exit Sub
        Else
            MyBase.OnCreateControl()
        End If
    End Sub

    Private Sub AddEditorButtons()
        ' Buttons are rebuilt from scratch, so every call reflects the current lookup code, new
        ' command and URL commands.
        Me.Properties.Buttons.Clear()

        'add calendar if required
        If LookupCode.MatchesRegExp("Date|Calendar|Period|Month", True) Then
            ' The calendar and clock buttons are Combo buttons with no Tag, which OnClickButton
            ' routes to LookupForValue.
            Me.Properties.Buttons.Add(New EditorButton(ButtonPredefines.Combo) With {
                .Image = velvatix.BO.ResourceProxy.GetImg("miniCalendar", Nothing),
                .ImageLocation = ImageLocation.MiddleLeft})
        ElseIf MyCellinfo.LookupCode.MatchesRegExp("Time", True) Then
            Me.Properties.Buttons.Add(New EditorButton(ButtonPredefines.Combo) With {
                .Image = velvatix.BO.ResourceProxy.GetImg("miniHour", Nothing),
                .ImageLocation = ImageLocation.MiddleLeft})
        ElseIf Not String.IsNullOrEmpty(LookupCode) OrElse MyCellinfo.Items IsNot Nothing Then
            'add GO button (a lookup list, or the cell's own list of values)
            Me.Properties.Buttons.Add(New EditorButton(ButtonPredefines.Glyph))
        End If

        ' Add a NEW button
        If Not String.IsNullOrEmpty(Me.NewCommand) Then
            Me.Properties.Buttons.Add(New EditorButton(ButtonPredefines.Plus))
        End If

        ' Add customized button
        For Each bt As ColumnURLCommand In UrlCommands
            ' Commands the user is not permitted to run get no button at all.
            If bt.IsPermited() Then
                ' The command is kept in Tag so OnClickButton can recognise the custom button and
                ' run its URL.
                Me.Properties.Buttons.Add(New EditorButton(ButtonPredefines.Combo) With {
                .ToolTip = bt.ToolTips,
                .Image = bt.Image,
                .Tag = bt})
            End If
        Next
    End Sub

    Private Sub AddIcon()
        Dim parent As DevExpress.XtraLayout.LayoutControl
        Dim layItem As DevExpress.XtraLayout.LayoutControlItem

        ' The icon can only be shown through a layout item, so an editor placed elsewhere gets
        ' none.
        parent = TryCast(Me.Parent, DevExpress.XtraLayout.LayoutControl)
        If (Not parent Is Nothing) Then
            layItem = parent.GetItemByControl(Me)
            If (Not layItem Is Nothing AndAlso Not String.IsNullOrWhiteSpace(MyCellinfo.IconName)) Then
                layItem.Image = velvatix.BO.ResourceProxy.GetImg(MyCellinfo.IconName, Nothing)
                layItem.ImageAlignment = System.Drawing.ContentAlignment.MiddleLeft
                layItem.ImageToTextDistance = 10
            End If
        End If
    End Sub

    Public Property NewCommand As String
        Get
            If Not String.IsNullOrEmpty(_newCommand) Then
                Return _newCommand
            Else
                ' With no command of its own the editor uses the cell info's "new" command, so a
                ' Plus button can appear without NewCommand ever being set.
                Return MyCellinfo.GetShortCommandForNew
            End If
        End Get
        Set(value As String)
            ' Nothing is normalised to empty so it compares equal to the unset field and causes no
            ' needless rebuild.
            value = Nz(value, String.Empty)
            If _newCommand <> value Then
                _newCommand = value
                Me.AddEditorButtons()
            End If
        End Set
    End Property

    Public Property LookupCode() As String
        Get
            If Not String.IsNullOrEmpty(_lookupCode) Then
                ' Codes containing boxed variables are filled from the parent form's variables on
                ' every read, so the result can change as form values change; the raw code stays
                ' in _lookupCode.
                If _lookupCode.GetBoxedVariables(False).Count > 0 Then
                    Dim parent = Me.GetParent(Of UserForm)()
                    If (Not parent Is Nothing) Then
                        Return _lookupCode.DecorateWithDictionary(parent.GetFormVariables, False, "")
                    Else
                        Return _lookupCode
                    End If
                Else
                    Return _lookupCode
                End If
            Else
                Return MyCellinfo.LookupCode
            End If
        End Get
        Set(value As String)
            value = Nz(value, String.Empty)
            If _lookupCode <> value Then
                _lookupCode = value
                Me.AddEditorButtons()
            End If
        End Set
    End Property

    Public Property IsMultiValues As Boolean
        Get
            If Not String.IsNullOrEmpty(_isMultiValue) Then
                ' Set stores "Y" or "N"; once set, the cell info's flag is never consulted again.
                Return _isMultiValue.MatchesRegExp("Y", True)
            Else
                Return MyCellinfo.IsMultiValues
            End If
        End Get
        Set(value As Boolean)
            _isMultiValue = If(value, "Y", "N")
        End Set
    End Property

    ''' <summary>
    ''' Both entering and clicking tell the parent form which editor is active.
    ''' </summary>
    Protected Overrides Sub OnEditorEnter(e As EventArgs)
        MyBase.OnEditorEnter(e)

        Dim parent = Me.GetParent(Of UserForm)()
        If (Not parent Is Nothing) Then
            parent.EnterEditor(Me)
        End If
    End Sub

    Protected Overrides Sub OnClick(e As EventArgs)
        MyBase.OnClick(e)
        Dim parent = Me.GetParent(Of UserForm)()
        If (Not parent Is Nothing) Then
            parent.EnterEditor(Me)
        End If
    End Sub

    ''' <summary>
    ''' Validation is the point where the value is committed, so SubmitValue runs before the base
    ''' raises Validated.
    ''' </summary>
    Protected Overrides Sub OnValidated(e As EventArgs)
        Me.SubmitValue()
        MyBase.OnValidated(e)
    End Sub

    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        ' F5 opens the lookup only when some button is visible, for example a date cell with its
        ' calendar button.
        If e.KeyCode = Keys.F5 AndAlso Me.Properties.Buttons.VisibleCount > 0 Then
            Me.LookupForValue()
        ElseIf e.KeyCode = Keys.Enter Then
            Dim ctrl = Me.GetParent(Of UserForm)()
            If (Not ctrl Is Nothing) Then
                ' Enter moves focus to the next control in the form's tab order; the base handler
                ' still runs afterwards.
                ctrl.SelectNextControl(Me, True, True, True, True)
            End If
        End If
        MyBase.OnKeyDown(e)
    End Sub

    Protected Overrides Sub OnClickButton(ByVal buttonInfo As DevExpress.XtraEditors.Drawing.EditorButtonObjectInfoArgs)
        ' Without a part around the form (FORMUC, or BOEditUC for a business object) no button does anything.
        Dim parentControl = Me.GetParent(Of UCBase)()
        ' Every button, including the plain lookup, is ignored when no UCBase ancestor exists.
        If parentControl Is Nothing Then Exit Sub

        If buttonInfo.Button.Kind = ButtonPredefines.Plus Then 'If NEW button then use NewCommand link
            Dim cmd As velvatixCmdArgs = velvatixCmdArgs.NewArgsFromURLLink(NewCommand)
            ' The new-item command always runs as a Create action whatever action its link
            ' carried.
            cmd._Action = TransactionTypes.Create.ToString
            parentControl.KeepEditingStatus(Me)
            ' The editing state is saved before sending, and the callback restores it with the
            ' command's output string, for example the code of the item just created.
            parentControl.SendCmd(cmd, Sub() parentControl.ResumeEditingStatus(cmd.GetOutputVariable(Of String)()))
        ElseIf buttonInfo.Button.Kind = ButtonPredefines.Combo AndAlso Not buttonInfo.Button.Tag Is Nothing Then
            Dim eduInfo = TryCast(buttonInfo.Button.Tag, ColumnURLCommand)
            If Not eduInfo Is Nothing Then
                parentControl.KeepEditingStatus(Me)
                Me.GetParent(Of UserForm)()?.PrepareAndRunCommand(eduInfo.UrlCommand, Nothing)
            End If
        Else
            ' Glyph buttons and untagged Combo buttons end here.
            LookupForValue()
        End If
    End Sub

    ''' <summary>
    ''' Show selecting dialog when clicking the button on the editor
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LookupForValue()
        Try
            Dim rs As String = String.Empty
            ' The cell's own item list is used only when the editor has no lookup code of its own,
            ' even if the cell info supplies one.
            If String.IsNullOrWhiteSpace(_lookupCode) AndAlso MyCellinfo.Items IsNot Nothing Then
                If IsMultiValues Then
                    ' LookupCode still supplies the dialog title, and the current text is trimmed
                    ' so trailing padding does not stop the preselection.
                    rs = MultiValueSelector.SelectValues(DirectCast(MyCellinfo.Items, Object()),
                              String.Format(ResStr("Select from the list {0}"), ResStr(LookupCode)),
                              Me.Text.TrimEnd, Nothing, NewCommand)
                Else
                    rs = ValueSelector.SelectValue(DirectCast(MyCellinfo.Items, Object()),
                                  String.Format(ResStr("Select from the list {0}"), ResStr(LookupCode)),
                                  Me.Text.TrimEnd, Nothing, NewCommand)
                End If

            ElseIf Not IsMultiValues AndAlso LookupCode.MatchesRegExp("^calendar$|^date$", True) Then
                ' The calendar button asks for a date, the clock button for a time of day.
                rs = DateSelector.SelectValue(Me.Text.TrimEnd)
            ElseIf LookupCode.MatchesRegExp("^time$", True) Then
                ' A "time" code always opens the clock selector, even for a multi-value editor.
                rs = TimeSelector.SelectValue(Me.Text.TrimEnd)
            ElseIf LookupCode.MatchesRegExp("^calendar$|^date$|^month$|^period$", True) Then
                ' The periods (or dates) to pick from are the list the code names.
                Dim periods = LinkSources.BuilInfoListFromURL(LookupCode)
                ' A calendar or date code reaches this branch only for a multi-value editor,
                ' because the single-value case was taken above.
                If IsMultiValues Then
                    rs = MultiValueSelector.SelectValues(periods,
                              String.Format(ResStr("Select from the list {0}"), ResStr(LookupCode)),
                              Me.Text.TrimEnd, Nothing, NewCommand)
                Else
                    rs = ValueSelector.SelectValue(periods,
                                  String.Format(ResStr("Select from the list {0}"), ResStr(LookupCode)),
                                  Me.Text.TrimEnd, Nothing, NewCommand)
                End If
            ElseIf Not String.IsNullOrWhiteSpace(LookupCode) Then
                ' Any other non-blank code is treated as a link that yields a list of values.
                Dim lstObject = LinkSources.BuilInfoListFromURL(LookupCode)
                If IsMultiValues Then
                    rs = MultiValueSelector.SelectValues(lstObject,
                              String.Format(ResStr("Select from the list {0}"), ResStr(LookupCode)),
                              Me.Text.TrimEnd, Nothing, NewCommand)
                Else
                    rs = ValueSelector.SelectValue(lstObject,
                                  String.Format(ResStr("Select from the list {0}"), ResStr(LookupCode)),
                                  Me.Text.TrimEnd, Nothing, NewCommand)
                End If
            End If

            ' An empty result leaves the text alone, and an unchanged one is not submitted again.
            If Not String.IsNullOrEmpty(rs) Then
                If Me.Text <> rs Then
                    Me.Text = rs
                    Me.SubmitValue()
                End If
            End If
        Catch ex As Exception
            ' Errors are shown through the enclosing UCBase.
            Dim parentControl = Me.GetParent(Of UCBase)
            If (Not parentControl Is Nothing) Then parentControl.SendMsg(ex)
        End Try

    End Sub

    Private Sub NewDialogClosing(ByVal Sender As Object, ByVal e As FormClosingEventArgs)
    End Sub

    ''' <summary>
    ''' The list urlcommands associating with a control (button with glyph)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property UrlCommands As List(Of ColumnURLCommand)
        Get
            ' The list is the live one, so callers may add commands; RestoreSettings swaps in a
            ' new list.
            Return _urlCommands
        End Get
    End Property


    ''' <summary>
    ''' To save the editor settings
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SaveSettings() As XElement Implements IpbsEditor.SaveSettings
        Dim th As DevExpress.Utils.SuperToolTip
        ' The root records the value ID, runtime type, cell address and mapped field so that saved
        ' settings can be matched to a cell.
        Dim xe = <velvatixControl id=<%= Me.GetValueID %> type=<%= Me.GetType %> name=<%= Me.MyCellinfo.CellAddress %> mappedto=<%= Me.MyCellinfo.MappedToField %>></velvatixControl>
        With xe
            ' The raw fields are saved, not the resolved properties, so a value inherited from the
            ' cell info or filled from form variables is not frozen into the settings.
            .SetElementValue("NewCommand", Me._newCommand)
            .SetElementValue("LookupCode", Me._lookupCode)
            .SetElementValue("Appearance", Me.Properties.Appearance.SaveAppearanceToString(Me.GetValueID))
            .SetElementValue("AppearanceFocused", Me.Properties.AppearanceFocused.SaveAppearanceToString(Me.GetValueID))
            .SetElementValue("MaxLength", Me.Properties.MaxLength)
            .SetElementValue("MaximumSize", DrawingTypeExtensions.SaveSizeToString(Me.MaximumSize))
            .SetElementValue("CharacterCasing", CInt(Me.Properties.CharacterCasing))
            .SetElementValue("Mask", MaskExtension.SaveMaskToString(Me.Properties.Mask))

            ' Commands are added as child XML, which RestoreSettings reads back from the same
            ' element.
            .Add(ColumnURLCommand.SaveCommandsToXML(UrlCommands))

            th = Me.SuperTip
            ' The tooltip element is written only when a tooltip exists.
            If Not th Is Nothing Then
                .SetElementValue("SuperTip", SuperToolTipExtension.SaveToolTipToString(th))
            End If
        End With
        Return xe
    End Function

    ''' <summary>
    ''' to read then set back to its state before leaving
    ''' </summary>
    ''' <param name="settingXML"></param>
    ''' <remarks></remarks>
    Public Sub RestoreSettings(ByVal settingXML As XElement) Implements IpbsEditor.RestoreSettings
        ' The VB XML Value axis yields Nothing when the element is missing, so Nz turns an absent
        ' setting into empty and it is skipped.
        Dim appearanceOfLable = Nz(settingXML.Descendants("Appearance").Value, String.Empty)
        If Not String.IsNullOrEmpty(appearanceOfLable) Then
            Me.Properties.Appearance.AssignInternal(velvatix.UI.Extensions.AppearanceExtensions.RestoreAppearanceLabelControl(appearanceOfLable))
        End If

        Dim appFocus = Nz(settingXML.Descendants("AppearanceFocused").Value, String.Empty)
        If Not String.IsNullOrEmpty(appFocus) Then
            Me.Properties.AppearanceFocused.AssignInternal(velvatix.UI.Extensions.AppearanceExtensions.RestoreAppearanceLabelControl(appFocus))
        End If

        ' The fields are set directly, bypassing the property setters, so the buttons are not
        ' rebuilt until SettingsAfterRestoring.
        _newCommand = Nz(settingXML.Descendants("NewCommand").Value, String.Empty)
        _lookupCode = Nz(settingXML.Descendants("LookupCode").Value, String.Empty)

        ' A missing or zero MaxLength keeps the current limit instead of setting it to 0.
        Dim maxLength As Integer = Nz(settingXML.Descendants("MaxLength").Value, 0).ToInteger
        If maxLength > 0 Then
            Me.Properties.MaxLength = maxLength
        End If

        Dim strSize = Nz(settingXML.Descendants("MaximumSize").Value, String.Empty)
        If Not String.IsNullOrWhiteSpace(strSize) Then
            Me.MaximumSize = DrawingTypeExtensions.RestoreSizeFromString(strSize)
        End If

        '--------------------
        'restore mask properties
        '--------------------
        Me.Properties.Mask.Assign(MaskExtension.RestoreMaskFromString(Nz(settingXML.Descendants("Mask").Value, String.Empty)))

        Dim strToolTip = Nz(settingXML.Descendants("SuperTip").Value, String.Empty)
        ' An existing tooltip is replaced only when the stored string restores to one.
        Dim th As DevExpress.Utils.SuperToolTip = SuperToolTipExtension.RestoreToolTipFromString(strToolTip)
        If Not th Is Nothing Then
            Me.SuperTip = th
        End If

        _urlCommands = ColumnURLCommand.RestoreCommandsFromXML(settingXML)

        ' A missing value becomes 0 and is assigned as the CharacterCasing enum value.
        Me.Properties.CharacterCasing = Nz(settingXML.Descendants("CharacterCasing").Value, 0).ToInteger
    End Sub

    ''' <summary>
    ''' The current used cellinfo
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MyCellinfo As velvatix.BO.Forms.CellInfo Implements IpbsEditor.MyCellinfo
        Get
            ' Loaded lazily from the repository item, so an editor created from settings still
            ' finds its cell info.
            If _myCellInfo Is Nothing Then
                If Not Me.Properties Is Nothing Then
                    _myCellInfo = Me.Properties._cellInfo
                End If
            End If

            Return _myCellInfo
        End Get
        Set(ByVal value As velvatix.BO.Forms.CellInfo)
            If Not value Is Nothing Then
                Dim tmpFormula As String = String.Empty
                ' The new cell info always receives the previous one's TemplateFormula, or an
                ' empty string when there was no previous one.
                If Not _myCellInfo Is Nothing Then tmpFormula = _myCellInfo.TemplateFormula
                _myCellInfo = value
                _myCellInfo.TemplateFormula = tmpFormula
            Else
                _myCellInfo = Nothing
            End If
        End Set
    End Property

    Public Function GetValueID() As String Implements IpbsEditor.GetValueID
        ' Reads the field, not the property, so it never triggers the lazy load; without cell info
        ' the control's ToString serves as the ID.
        If _myCellInfo Is Nothing Then
            Return Me.ToString
        Else
            Return _myCellInfo.Name
        End If
    End Function

    Public Property Value As String Implements IpbsEditor.Value
        Get
            ' A null EditValue reads as an empty string, and setting Nothing stores an empty
            ' string.
            Return DNz(Me.EditValue, String.Empty)
        End Get
        Set(ByVal value As String)
            Me.EditValue = Nz(value, String.Empty)
        End Set
    End Property

    Public Function TextVisible() As Boolean Implements IpbsEditor.TextVisible
        Return True
    End Function

    Public Property Editable As Boolean Implements IpbsEditor.Editable
        Get
            ' Editable is the inverse of the repository item's ReadOnly flag.
            If (Me.Properties.ReadOnly) Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
            Me.Properties.ReadOnly = Not value
        End Set
    End Property

    Friend Sub UpdateControlValue() Implements IpbsEditor.UpdateControlValue
        ' Visibility is set from conditional formatting before the value is copied from the cell
        ' info.
        Me.SetVisibilityBaseOnConditionalFormat(MyCellinfo)
        Me.EditValue = MyCellinfo.Text
        ' Colours are changed only when the cell has a new conditional format, so otherwise the
        ' restored appearance is kept.
        If MyCellinfo.HavingNewConditionalFormat Then
            Me.Properties.Appearance.BackColor = MyCellinfo.BackColor
            Me.Properties.Appearance.ForeColor = MyCellinfo.ForeColor
        End If
        Me.ShowValidationIcon(MyCellinfo)
    End Sub

    Public Sub SettingsAfterRestoring() Implements IpbsEditor.SettingsAfterRestoring
        ' Runs after RestoreSettings: it builds the buttons from the restored fields and adds the
        ' layout icon.
        Me.EnterMoveNextControl = True
        Me.AddEditorButtons()
        Me.AddIcon()
    End Sub

#Region "Properties"

    Shared Sub New()
        ' Registration runs once per type before any instance exists, so the DevExpress editor
        ' registry knows riButtonEdit.
        riButtonEdit.Register()
    End Sub

    ''' <summary>The registered repository item of this editor (EditorTypeName).</summary>
    Protected Overrides Function CreateRepositoryItem() As DevExpress.XtraEditors.Repository.RepositoryItem
        Return New riButtonEdit
    End Function

    ''' <summary>
    ''' This name must match the one under which riButtonEdit is registered.
    ''' </summary>
    Public Overrides ReadOnly Property EditorTypeName() As String
        Get
            Return "riButtonEdit"
        End Get
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)>
    Public Shadows ReadOnly Property Properties() As riButtonEdit
        Get
            ' Returns the base repository item typed as riButtonEdit, which CreateRepositoryItem
            ' guarantees.
            Return TryCast(MyBase.Properties, riButtonEdit)
        End Get
    End Property
#End Region


    Public Overloads Shared Function CreateButtonEdit(ByVal info As CellInfo) As velvatixButtonEdit
        ' With no cell info no editor is created.
        If info Is Nothing Then Return Nothing
        Dim bed As New velvatixButtonEdit
        With bed
            ' The name uses the mapped field, or the cell address when no field is mapped, so a
            ' cell mapped to "Amount" gives "bedAmount".
            .Name = String.Format("bed{0}", Nz(info.MappedToField, info.CellAddress))
            .Value = info.Text
            .MyCellinfo = info
            ' Read-only cells produce a read-only editor.
            .Editable = Not info.IsReadonly
        End With
        Return bed
    End Function

    Public Function GetDescriptionOfTheSelectedCode() As String
        Dim currValue = Me.Text.TrimEnd()
        ' "..." is returned when no description is found.
        Dim description = "..."
        Dim lstDic = Me.MyCellinfo.ItemDic
        ' With no own lookup code, the cell's item dictionary maps the trimmed text to its
        ' description.
        If String.IsNullOrEmpty(_lookupCode) AndAlso lstDic IsNot Nothing Then
            If lstDic.ContainsKey(currValue) Then
                description = CType(lstDic(currValue), String)
            End If
        Else
            Dim lookupValues As Object = LinkSources.BuilInfoListFromURL(LookupCode)
            If TypeOf (lookupValues) Is DataTable Then
                Dim tb As DataTable = CType(lookupValues, DataTable)
                ' Tables need at least three columns: column 0 holds the code and column 2 the
                ' description.
                If tb.Columns.Count > 2 Then
                    For Each dr As DataRow In tb.Rows
                        If dr(0).ToString.Equals(currValue) OrElse dr.ToString.Equals(currValue) Then
                            description = dr(2).ToString
                            Exit For
                        End If
                    Next
                End If
            ElseIf LookupCode.MatchesRegExp("Period|Month", True) Then
                For Each dr As IInfo In lookupValues
                    ' Period codes are compared through SmartPeriod, so differently written forms
                    ' of the same period can match.
                    If (New SmartPeriod(dr.Code)).Equals(currValue) Then
                        description = dr.Description
                        Exit For
                    End If
                Next
            Else
                Dim found As Boolean = False
                ' The list is searched only when its first element is an IInfo, so an empty list
                ' keeps "...".
                If CType(lookupValues, IList).Count > 0 AndAlso
                   TypeOf (lookupValues(0)) Is IInfo Then
                    found = True
                End If
                If found Then
                    For Each dr As IInfo In lookupValues
                        If dr.Code.Equals(currValue) OrElse (dr).ToString.Equals(currValue) Then
                            description = dr.Description
                            Exit For
                        End If
                    Next
                End If
            End If
        End If

        Return description
    End Function
End Class

End Namespace
