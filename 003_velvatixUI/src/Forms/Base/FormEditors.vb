Imports DevExpress.XtraEditors
Imports DevExpress.XtraLayout
Imports velvatix.BO.Forms
Imports velvatix.UI.Extensions

Namespace Forms

    ''' <summary>Form settings shared by the generated forms.</summary>
    Public NotInheritable Class FormGlobalParameters
        ''' <summary>
        ''' The private constructor, together with NotInheritable, means no instance can be created
        ''' or derived outside this class, so the type is only a holder for shared settings.
        ''' </summary>
        Private Sub New()
        End Sub
        ''' <summary>Distance between a layout item's image and its caption.</summary>
        Public Shared Property ImageToTextDistance As Integer = 5
    End Class

    ''' <summary>What the simple form editors share: submitting a changed value to the form, running a cell's command.</summary>
    Friend Module FormEditorCommon
        ''' <summary>
        ''' Forwards a user change from an editor to the UserForm that contains it. Nothing happens
        ''' if the editor sits in a grid, has no UserForm ancestor, or does not implement
        ''' IpbsEditor; no error is raised in any of these cases.
        ''' </summary>
        Friend Sub Submit(editor As Control)
            ' Only the direct parent is checked. An editor whose Parent is a GridControl is an
            ' in-place grid editor and never submits through this path.
            If TypeOf editor.Parent Is DevExpress.XtraGrid.GridControl Then Return
            Dim form = editor.GetParent(Of UserForm)()
            ' The TypeOf test guards the CType, so a plain Control that is not an IpbsEditor is
            ' ignored rather than causing a cast exception.
            If form IsNot Nothing AndAlso TypeOf editor Is IpbsEditor Then form.SubmitValue(CType(editor, IpbsEditor))
        End Sub

        ''' <summary>Runs the cell's URL command (its text) through the form.</summary>
        Friend Sub RunCellCommand(editor As Control, info As CellInfo)
            ' Link and button clicks pass MyCellinfo here, so an editor created without cell info
            ' does nothing when clicked.
            If info Is Nothing Then Return
            ' The cell's Text is the command string itself. Convert.ToString turns a Nothing Text
            ' into an empty string, so the next check covers both a missing and a blank command.
            Dim cmd = Convert.ToString(info.Text)
            If String.IsNullOrEmpty(cmd) Then Return
            ' The null-conditional call means an editor that is not yet on a UserForm drops the
            ' command silently.
            editor.GetParent(Of UserForm)()?.PrepareAndRunCommand(cmd)
        End Sub

        ''' <summary>
        ''' Builds the element that every editor's SaveSettings returns. For an editor without cell
        ''' info the result has only id and type, for example &lt;velvatixControl id="..."
        ''' type="..."/&gt;; the name and mappedto attributes appear only when MyCellinfo is set.
        ''' </summary>
        Friend Function Settings(editor As IpbsEditor, ctrl As Control) As XElement
            ' The control is passed separately because IpbsEditor does not expose GetType of the
            ' concrete control; every caller passes Me twice. The type attribute holds the full
            ' .NET type name of the control.
            Dim x As New XElement("velvatixControl", New XAttribute("id", editor.GetValueID()), New XAttribute("type", ctrl.GetType().ToString()))
            If editor.MyCellinfo IsNot Nothing Then
                x.Add(New XAttribute("name", Convert.ToString(editor.MyCellinfo.CellAddress)), New XAttribute("mappedto", Convert.ToString(editor.MyCellinfo.MappedToField)))
            End If
            Return x
        End Function
    End Module

    ''' <summary>A radio group: one button per item of the cell's validation list; the value is the chosen item's value.</summary>
    Public Class velvatixRadio
        Inherits RadioGroup
        Implements IpbsEditor
        ''' <summary>
        ''' Raised only while UpdateControlValue writes the cell's text into the control.
        ''' EditValueChanged uses it to tell a refresh from a user choice, so a refresh is not
        ''' echoed back to the form.
        ''' </summary>
        Private _showing As Boolean

        ''' <summary>
        ''' The info argument must not be Nothing, because its Name is read at once. Each
        ''' validation-list item becomes one button whose value is the item object itself and whose
        ''' caption is that object's string form. A list that is not IEnumerable, including Nothing,
        ''' gives a group with no buttons.
        ''' </summary>
        Public Shared Function CreateRadio(info As CellInfo) As velvatixRadio
            Dim e As New velvatixRadio With {.Name = Convert.ToString(info.Name), .MyCellinfo = info}
            If TypeOf info.ValidationList Is IEnumerable Then
                For Each it In CType(info.ValidationList, IEnumerable)
                    e.Properties.Items.Add(New DevExpress.XtraEditors.Controls.RadioGroupItem(it, Convert.ToString(it)))
                Next
            End If
            ' The first value is written under _showing, and the new control has no parent form
            ' yet, so building the radio never submits anything.
            e.UpdateControlValue()
            Return e
        End Function

        ''' <summary>
        ''' The cell this editor shows. When it is Nothing, UpdateControlValue leaves the control as
        ''' it is and GetValueID falls back to the control's Name.
        ''' </summary>
        Public Property MyCellinfo As CellInfo Implements IpbsEditor.MyCellinfo

        Public Function GetValueID() As String Implements IpbsEditor.GetValueID
            ' For example, a cell named "Amount" gives "Amount". Factory-made editors take their
            ' Name from info.Name, so both branches agree for them.
            Return If(MyCellinfo Is Nothing, Name, Convert.ToString(MyCellinfo.Name))
        End Function

        Public Property Value As String Implements IpbsEditor.Value
            Get
                ' Convert.ToString turns a Nothing EditValue, meaning no button is chosen, into an
                ' empty string.
                Return Convert.ToString(EditValue)
            End Get
            Set(value As String)
                ' Assigning EditValue raises EditValueChanged. Outside UpdateControlValue this
                ' therefore submits the value to the form.
                EditValue = value
            End Set
        End Property

        ''' <summary>
        ''' Editable is the inverse of Properties.ReadOnly, so setting Editable to False makes the
        ''' group read-only without disabling it.
        ''' </summary>
        Public Property Editable As Boolean Implements IpbsEditor.Editable
            Get
                Return Not Properties.ReadOnly
            End Get
            Set(value As Boolean)
                Properties.ReadOnly = Not value
            End Set
        End Property

        ''' <summary>Shows the cell's current text.</summary>
        Public Sub UpdateControlValue() Implements IpbsEditor.UpdateControlValue
            If MyCellinfo Is Nothing Then Return
            ' The flag must be set before the value is written; otherwise the change handler would
            ' treat the refresh as a user edit and submit it back.
            _showing = True
            Try
                Value = Convert.ToString(MyCellinfo.Text)
            Finally
                _showing = False
            End Try
        End Sub

        ''' <summary>
        ''' None of these editors hides its caption; every implementation in this file returns True.
        ''' </summary>
        Public Function TextVisible() As Boolean Implements IpbsEditor.TextVisible
            Return True
        End Function

        ''' <summary>
        ''' RestoreSettings and SettingsAfterRestoring below are empty, so restoring a layout leaves
        ''' the radio group exactly as its cell info built it.
        ''' </summary>
        Public Function SaveSettings() As XElement Implements IpbsEditor.SaveSettings
            Return Settings(Me, Me)
        End Function

        Public Sub RestoreSettings(ele As XElement) Implements IpbsEditor.RestoreSettings
        End Sub

        Public Sub SettingsAfterRestoring() Implements IpbsEditor.SettingsAfterRestoring
        End Sub

        ''' <summary>
        ''' Only changes made outside UpdateControlValue reach the form; for example, a click on a
        ''' button submits the chosen item's value.
        ''' </summary>
        Private Sub Me_EditValueChanged(sender As Object, e As EventArgs) Handles Me.EditValueChanged
            If Not _showing Then Submit(Me)
        End Sub
    End Class

    ''' <summary>A read-only label showing the cell's text.</summary>
    Public Class velvatixLabel
        Inherits LabelControl
        Implements IpbsEditor
        Private _showing As Boolean

        ''' <summary>
        ''' The label has no change handler, so it only displays the cell's text and never submits.
        ''' </summary>
        Public Shared Function CreateLable(info As CellInfo) As velvatixLabel
            Dim e As New velvatixLabel With {.Name = Convert.ToString(info.Name), .MyCellinfo = info}
            e.UpdateControlValue()
            Return e
        End Function

        Public Property MyCellinfo As CellInfo Implements IpbsEditor.MyCellinfo

        Public Function GetValueID() As String Implements IpbsEditor.GetValueID
            Return If(MyCellinfo Is Nothing, Name, Convert.ToString(MyCellinfo.Name))
        End Function

        Public Property Value As String Implements IpbsEditor.Value
            Get
                ' Value is the label's Text, so reading it returns exactly what UpdateControlValue
                ' last wrote.
                Return Text
            End Get
            Set(value As String)
                Text = value
            End Set
        End Property

        Public Property Editable As Boolean Implements IpbsEditor.Editable
            Get
                ' A label is always reported as non-editable, whatever the form asks for.
                Return False
            End Get
            Set(value As Boolean)
                ' a label is never edited
            End Set
        End Property

        ''' <summary>Shows the cell's current text.</summary>
        Public Sub UpdateControlValue() Implements IpbsEditor.UpdateControlValue
            If MyCellinfo Is Nothing Then Return
            _showing = True
            Try
                Value = Convert.ToString(MyCellinfo.Text)
            Finally
                _showing = False
            End Try
        End Sub

        Public Function TextVisible() As Boolean Implements IpbsEditor.TextVisible
            Return True
        End Function

        Public Function SaveSettings() As XElement Implements IpbsEditor.SaveSettings
            Return Settings(Me, Me)
        End Function

        Public Sub RestoreSettings(ele As XElement) Implements IpbsEditor.RestoreSettings
        End Sub

        Public Sub SettingsAfterRestoring() Implements IpbsEditor.SettingsAfterRestoring
        End Sub
    End Class

    ''' <summary>A progress bar showing the cell's number (0-100).</summary>
    Public Class velvatixProgress
        Inherits ProgressBarControl
        Implements IpbsEditor
        Private _showing As Boolean

        ''' <summary>
        ''' As with the other factories, info must not be Nothing, and the bar starts with the
        ''' cell's current text.
        ''' </summary>
        Public Shared Function CreateBar(info As CellInfo) As velvatixProgress
            Dim e As New velvatixProgress With {.Name = Convert.ToString(info.Name), .MyCellinfo = info}
            e.UpdateControlValue()
            Return e
        End Function

        Public Property MyCellinfo As CellInfo Implements IpbsEditor.MyCellinfo

        Public Function GetValueID() As String Implements IpbsEditor.GetValueID
            Return If(MyCellinfo Is Nothing, Name, Convert.ToString(MyCellinfo.Name))
        End Function

        Public Property Value As String Implements IpbsEditor.Value
            Get
                ' EditValue holds the integer form, so the getter returns that number as text
                ' rather than the raw string that was assigned.
                Return Convert.ToString(EditValue)
            End Get
            Set(value As String)
                ' The text goes through the ToInteger extension before it is stored, so the bar
                ' always receives a number instead of the raw cell text.
                EditValue = value.ToInteger()
            End Set
        End Property

        Public Property Editable As Boolean Implements IpbsEditor.Editable
            Get
                ' The bar is display-only and has no change handler, so it never submits.
                Return False
            End Get
            Set(value As Boolean)
                ' a progress bar is never edited
            End Set
        End Property

        ''' <summary>Shows the cell's current text.</summary>
        Public Sub UpdateControlValue() Implements IpbsEditor.UpdateControlValue
            If MyCellinfo Is Nothing Then Return
            _showing = True
            Try
                Value = Convert.ToString(MyCellinfo.Text)
            Finally
                _showing = False
            End Try
        End Sub

        Public Function TextVisible() As Boolean Implements IpbsEditor.TextVisible
            Return True
        End Function

        Public Function SaveSettings() As XElement Implements IpbsEditor.SaveSettings
            Return Settings(Me, Me)
        End Function

        Public Sub RestoreSettings(ele As XElement) Implements IpbsEditor.RestoreSettings
        End Sub

        Public Sub SettingsAfterRestoring() Implements IpbsEditor.SettingsAfterRestoring
        End Sub
    End Class

    ''' <summary>A picture showing the image named by the cell's text.</summary>
    Public Class velvatixPicture
        Inherits PictureEdit
        Implements IpbsEditor
        Private _showing As Boolean
        ''' <summary>
        ''' Holds the name last assigned. It starts as an empty string, so Value is never Nothing
        ''' before the first assignment.
        ''' </summary>
        Private _imageName As String = String.Empty

        Public Shared Function CreatePicture(info As CellInfo) As velvatixPicture
            Dim e As New velvatixPicture With {.Name = Convert.ToString(info.Name), .MyCellinfo = info}
            e.UpdateControlValue()
            Return e
        End Function

        Public Property MyCellinfo As CellInfo Implements IpbsEditor.MyCellinfo

        Public Function GetValueID() As String Implements IpbsEditor.GetValueID
            Return If(MyCellinfo Is Nothing, Name, Convert.ToString(MyCellinfo.Name))
        End Function

        Public Property Value As String Implements IpbsEditor.Value
            Get
                ' Returns the stored name, not anything read from Image, so Value reports the name
                ' even when no image was found for it.
                Return _imageName
            End Get
            Set(value As String)
                ' The name is stored before the image lookup, so Value reflects it whatever the
                ' lookup returns.
                _imageName = value
                ' The image is looked up from ResourceProxy by name on every assignment; an
                ' UpdateControlValue call with a new cell text therefore swaps the picture.
                Image = velvatix.BO.ResourceProxy.GetImg(value, Nothing)
            End Set
        End Property

        Public Property Editable As Boolean Implements IpbsEditor.Editable
            Get
                Return False
            End Get
            Set(value As Boolean)
                ' a picture is never edited
            End Set
        End Property

        ''' <summary>Shows the cell's current text.</summary>
        Public Sub UpdateControlValue() Implements IpbsEditor.UpdateControlValue
            If MyCellinfo Is Nothing Then Return
            _showing = True
            Try
                Value = Convert.ToString(MyCellinfo.Text)
            Finally
                _showing = False
            End Try
        End Sub

        Public Function TextVisible() As Boolean Implements IpbsEditor.TextVisible
            Return True
        End Function

        Public Function SaveSettings() As XElement Implements IpbsEditor.SaveSettings
            Return Settings(Me, Me)
        End Function

        Public Sub RestoreSettings(ele As XElement) Implements IpbsEditor.RestoreSettings
        End Sub

        Public Sub SettingsAfterRestoring() Implements IpbsEditor.SettingsAfterRestoring
        End Sub
    End Class

    ''' <summary>A hyperlink: clicking runs the cell's URL command through the form.</summary>
    Public Class velvatixLink
        Inherits HyperLinkEdit
        Implements IpbsEditor
        Private _showing As Boolean
        ''' <summary>
        ''' The base OnClick runs first, so HyperLinkEdit's own click handling happens before the
        ''' cell command. The command comes from MyCellinfo.Text, not from the displayed Text.
        ''' </summary>
        Protected Overrides Sub OnClick(e As EventArgs)
            MyBase.OnClick(e)
            RunCellCommand(Me, MyCellinfo)
        End Sub

        Public Shared Function CreateLinkEdit(info As CellInfo) As velvatixLink
            Dim e As New velvatixLink With {.Name = Convert.ToString(info.Name), .MyCellinfo = info}
            e.UpdateControlValue()
            Return e
        End Function

        Public Property MyCellinfo As CellInfo Implements IpbsEditor.MyCellinfo

        Public Function GetValueID() As String Implements IpbsEditor.GetValueID
            Return If(MyCellinfo Is Nothing, Name, Convert.ToString(MyCellinfo.Name))
        End Function

        Public Property Value As String Implements IpbsEditor.Value
            Get
                ' Value mirrors the displayed link text. Changing it does not change the command,
                ' which is always read again from the cell.
                Return Text
            End Get
            Set(value As String)
                Text = value
            End Set
        End Property

        Public Property Editable As Boolean Implements IpbsEditor.Editable
            Get
                ' Reported as non-editable, but a click still runs the command, because OnClick
                ' does not consult Editable.
                Return False
            End Get
            Set(value As Boolean)
                ' a link is never edited
            End Set
        End Property

        ''' <summary>Shows the cell's current text.</summary>
        Public Sub UpdateControlValue() Implements IpbsEditor.UpdateControlValue
            If MyCellinfo Is Nothing Then Return
            _showing = True
            Try
                Value = Convert.ToString(MyCellinfo.Text)
            Finally
                _showing = False
            End Try
        End Sub

        Public Function TextVisible() As Boolean Implements IpbsEditor.TextVisible
            Return True
        End Function

        Public Function SaveSettings() As XElement Implements IpbsEditor.SaveSettings
            Return Settings(Me, Me)
        End Function

        Public Sub RestoreSettings(ele As XElement) Implements IpbsEditor.RestoreSettings
        End Sub

        Public Sub SettingsAfterRestoring() Implements IpbsEditor.SettingsAfterRestoring
        End Sub
    End Class

    ''' <summary>A push button: clicking runs the cell's URL command through the form.</summary>
    Public Class velvatixButton
        Inherits SimpleButton
        Implements IpbsEditor
        Private _showing As Boolean
        ''' <summary>
        ''' Same order as the link: base click handling first, then the cell's command through the
        ''' form.
        ''' </summary>
        Protected Overrides Sub OnClick(e As EventArgs)
            MyBase.OnClick(e)
            RunCellCommand(Me, MyCellinfo)
        End Sub

        Public Shared Function CreateButton(info As CellInfo) As velvatixButton
            Dim e As New velvatixButton With {.Name = Convert.ToString(info.Name), .MyCellinfo = info}
            e.UpdateControlValue()
            Return e
        End Function

        Public Property MyCellinfo As CellInfo Implements IpbsEditor.MyCellinfo

        Public Function GetValueID() As String Implements IpbsEditor.GetValueID
            Return If(MyCellinfo Is Nothing, Name, Convert.ToString(MyCellinfo.Name))
        End Function

        Public Property Value As String Implements IpbsEditor.Value
            Get
                Return Text
            End Get
            Set(value As String)
                Text = value
            End Set
        End Property

        Public Property Editable As Boolean Implements IpbsEditor.Editable
            Get
                ' Unlike the other editors, Editable maps to Enabled. A non-editable button is
                ' greyed out, and a disabled WinForms control does not raise clicks, so its
                ' command cannot run.
                Return Enabled
            End Get
            Set(value As Boolean)
                Enabled = value
            End Set
        End Property

        ''' <summary>Shows the cell's current text.</summary>
        Public Sub UpdateControlValue() Implements IpbsEditor.UpdateControlValue
            If MyCellinfo Is Nothing Then Return
            _showing = True
            Try
                Value = Convert.ToString(MyCellinfo.Text)
            Finally
                _showing = False
            End Try
        End Sub

        Public Function TextVisible() As Boolean Implements IpbsEditor.TextVisible
            Return True
        End Function

        Public Function SaveSettings() As XElement Implements IpbsEditor.SaveSettings
            Return Settings(Me, Me)
        End Function

        Public Sub RestoreSettings(ele As XElement) Implements IpbsEditor.RestoreSettings
        End Sub

        Public Sub SettingsAfterRestoring() Implements IpbsEditor.SettingsAfterRestoring
        End Sub
    End Class

    ''' <summary>A read-only text box showing the cell's text.</summary>
    Public Class velvatixTextEdit
        Inherits TextEdit
        Implements IpbsEditor
        Private _showing As Boolean

        Public Shared Function CreateReadOnlyTextEdit(info As CellInfo) As velvatixTextEdit
            Dim e As New velvatixTextEdit With {.Name = Convert.ToString(info.Name), .MyCellinfo = info}
            ' ReadOnly is set before the first value is shown. The Editable setter can lift it
            ' later, but this class has no change handler, so typed text would still not be
            ' submitted.
            e.Properties.ReadOnly = True
            e.UpdateControlValue()
            Return e
        End Function

        Public Property MyCellinfo As CellInfo Implements IpbsEditor.MyCellinfo

        Public Function GetValueID() As String Implements IpbsEditor.GetValueID
            Return If(MyCellinfo Is Nothing, Name, Convert.ToString(MyCellinfo.Name))
        End Function

        Public Property Value As String Implements IpbsEditor.Value
            Get
                Return Text
            End Get
            Set(value As String)
                ' Value is plain Text, with no conversion, so the cell's string is shown
                ' unchanged.
                Text = value
            End Set
        End Property

        Public Property Editable As Boolean Implements IpbsEditor.Editable
            Get
                Return Not Properties.ReadOnly
            End Get
            Set(value As Boolean)
                Properties.ReadOnly = Not value
            End Set
        End Property

        ''' <summary>Shows the cell's current text.</summary>
        Public Sub UpdateControlValue() Implements IpbsEditor.UpdateControlValue
            If MyCellinfo Is Nothing Then Return
            _showing = True
            Try
                Value = Convert.ToString(MyCellinfo.Text)
            Finally
                _showing = False
            End Try
        End Sub

        Public Function TextVisible() As Boolean Implements IpbsEditor.TextVisible
            Return True
        End Function

        Public Function SaveSettings() As XElement Implements IpbsEditor.SaveSettings
            Return Settings(Me, Me)
        End Function

        Public Sub RestoreSettings(ele As XElement) Implements IpbsEditor.RestoreSettings
        End Sub

        Public Sub SettingsAfterRestoring() Implements IpbsEditor.SettingsAfterRestoring
        End Sub
    End Class

    ''' <summary>A multi-line text box for the cell's text.</summary>
    Public Class velvatixMemoBox
        Inherits MemoEdit
        Implements IpbsEditor
        Private _showing As Boolean

        Public Shared Function CreateMemoBox(info As CellInfo) As velvatixMemoBox
            ' Unlike velvatixTextEdit, the memo box is not made read-only, so it is editable
            ' unless Editable is set to False.
            Dim e As New velvatixMemoBox With {.Name = Convert.ToString(info.Name), .MyCellinfo = info}
            e.UpdateControlValue()
            Return e
        End Function

        Public Property MyCellinfo As CellInfo Implements IpbsEditor.MyCellinfo

        Public Function GetValueID() As String Implements IpbsEditor.GetValueID
            Return If(MyCellinfo Is Nothing, Name, Convert.ToString(MyCellinfo.Name))
        End Function

        Public Property Value As String Implements IpbsEditor.Value
            Get
                Return Text
            End Get
            Set(value As String)
                Text = value
            End Set
        End Property

        Public Property Editable As Boolean Implements IpbsEditor.Editable
            Get
                Return Not Properties.ReadOnly
            End Get
            Set(value As Boolean)
                Properties.ReadOnly = Not value
            End Set
        End Property

        ''' <summary>Shows the cell's current text.</summary>
        Public Sub UpdateControlValue() Implements IpbsEditor.UpdateControlValue
            If MyCellinfo Is Nothing Then Return
            _showing = True
            Try
                Value = Convert.ToString(MyCellinfo.Text)
            Finally
                _showing = False
            End Try
        End Sub

        Public Function TextVisible() As Boolean Implements IpbsEditor.TextVisible
            Return True
        End Function

        Public Function SaveSettings() As XElement Implements IpbsEditor.SaveSettings
            Return Settings(Me, Me)
        End Function

        Public Sub RestoreSettings(ele As XElement) Implements IpbsEditor.RestoreSettings
        End Sub

        Public Sub SettingsAfterRestoring() Implements IpbsEditor.SettingsAfterRestoring
        End Sub

        ''' <summary>
        ''' User edits are forwarded through Submit, while refreshes made by UpdateControlValue are
        ''' suppressed by _showing.
        ''' </summary>
        Private Sub Me_EditValueChanged(sender As Object, e As EventArgs) Handles Me.EditValueChanged
            If Not _showing Then Submit(Me)
        End Sub
    End Class

    ''' <summary>A month picker: the value is the month as yyyy-MM.</summary>
    Public Class velvatixMonthEdit
        Inherits DateEdit
        Implements IpbsEditor
        Private _showing As Boolean

        Public Shared Function CreateMonthEdit(info As CellInfo) As velvatixMonthEdit
            Dim e As New velvatixMonthEdit With {.Name = Convert.ToString(info.Name), .MyCellinfo = info}
            ' The display format shows only the year and month. A Date value keeps its day inside
            ' EditValue, but the day is hidden on screen and dropped by the Value getter.
            e.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
            e.Properties.DisplayFormat.FormatString = "yyyy-MM"
            e.UpdateControlValue()
            Return e
        End Function

        Public Property MyCellinfo As CellInfo Implements IpbsEditor.MyCellinfo

        Public Function GetValueID() As String Implements IpbsEditor.GetValueID
            Return If(MyCellinfo Is Nothing, Name, Convert.ToString(MyCellinfo.Name))
        End Function

        Public Property Value As String Implements IpbsEditor.Value
            Get
                ' A Date is returned in the yyyy-MM form, whatever day it holds. Any other
                ' EditValue, such as text that failed to parse, comes back as its plain string,
                ' and Nothing gives an empty string.
                Return If(TypeOf EditValue Is Date, CDate(EditValue).ToString("yyyy-MM"), Convert.ToString(EditValue))
            End Get
            Set(value As String)
                Dim d As Date
                ' TryParse uses the current culture. On success a Date is stored; otherwise the
                ' raw string is kept in EditValue. CObj gives both branches of If the common type
                ' Object.
                EditValue = If(Date.TryParse(value, d), CObj(d), value)
            End Set
        End Property

        Public Property Editable As Boolean Implements IpbsEditor.Editable
            Get
                Return Not Properties.ReadOnly
            End Get
            Set(value As Boolean)
                Properties.ReadOnly = Not value
            End Set
        End Property

        ''' <summary>Shows the cell's current text.</summary>
        Public Sub UpdateControlValue() Implements IpbsEditor.UpdateControlValue
            If MyCellinfo Is Nothing Then Return
            _showing = True
            Try
                Value = Convert.ToString(MyCellinfo.Text)
            Finally
                _showing = False
            End Try
        End Sub

        Public Function TextVisible() As Boolean Implements IpbsEditor.TextVisible
            Return True
        End Function

        Public Function SaveSettings() As XElement Implements IpbsEditor.SaveSettings
            Return Settings(Me, Me)
        End Function

        Public Sub RestoreSettings(ele As XElement) Implements IpbsEditor.RestoreSettings
        End Sub

        Public Sub SettingsAfterRestoring() Implements IpbsEditor.SettingsAfterRestoring
        End Sub

        ''' <summary>
        ''' Picking a month submits it; the value the form reads is the yyyy-MM string from the
        ''' Value getter.
        ''' </summary>
        Private Sub Me_EditValueChanged(sender As Object, e As EventArgs) Handles Me.EditValueChanged
            If Not _showing Then Submit(Me)
        End Sub
    End Class

    ''' <summary>The layout item of a velvatixRadio.</summary>
    Public Class velvatixRadioLayoutItem
        Inherits LayoutControlItem

        Public Function GetEditor() As velvatixRadio
            ' TryCast returns Nothing when the item holds no control or a different control type,
            ' so callers must check the result.
            Return TryCast(Control, velvatixRadio)
        End Function
    End Class

    ''' <summary>The layout item of a velvatixLabel.</summary>
    Public Class velvatixLabelLayoutItem
        Inherits LayoutControlItem

        Public Function GetEditor() As velvatixLabel
            ' Returns Nothing unless the item's control is a velvatixLabel.
            Return TryCast(Control, velvatixLabel)
        End Function
    End Class

    ''' <summary>The layout item of a velvatixCombo.</summary>
    Public Class velvatixComboLayoutItem
        Inherits LayoutControlItem

        Public Function GetEditor() As velvatixCombo
            ' Returns Nothing unless the item's control is a velvatixCombo, for example before a
            ' control has been assigned.
            Return TryCast(Control, velvatixCombo)
        End Function
    End Class

    ''' <summary>The layout item of a velvatixGrid.</summary>
    Public Class velvatixGridLayoutItem
        Inherits LayoutControlItem

        Public Function GetEditor() As velvatixGrid
            ' Returns Nothing unless the item's control is a velvatixGrid.
            Return TryCast(Control, velvatixGrid)
        End Function
    End Class

    ''' <summary>
    ''' A layout item that shows the description of a lookup code (in the list ListCode) as a label, for the value of the
    ''' edit box it names; the language and currency settings are kept with the layout.
    ''' </summary>
    Public Class SLookupLayoutItem
        Inherits LayoutControlItem

        ''' <summary>
        ''' All five settings default to empty strings rather than Nothing. EditBox is the key
        ''' looked up in the form's editor dictionary.
        ''' </summary>
        Public Property ListCode As String = String.Empty
        Public Property Language As String = String.Empty
        Public Property Currency As String = String.Empty
        Public Property SubCurrency As String = String.Empty
        Public Property EditBox As String = String.Empty

        Public Sub New()
            ' Every item starts with its own LabelControl; SettingsAfterRestoring writes the
            ' looked-up description into this label's Text.
            Control = New LabelControl With {.Name = "lblSLookup"}
        End Sub

        ''' <summary>Shows the description of the edit box's value in ListCode's list.</summary>
        Public Sub SettingsAfterRestoring()
            ' The null-conditional call covers an item whose Control has been cleared. Without a
            ' UserForm ancestor, or with an empty EditBox, the label keeps its current text.
            Dim form = Control?.GetParent(Of UserForm)()
            If form Is Nothing OrElse String.IsNullOrEmpty(EditBox) Then Return
            Dim ed As IpbsEditor = Nothing
            ' An EditBox name that is not among the form's editors also leaves the label
            ' unchanged.
            If Not form.GetMyEditors().TryGetValue(EditBox, ed) Then Return
            ' The list is fetched again on every call, so the label reflects the list as it is at
            ' that moment.
            Dim list = velvatix.BO.LinkSources.DetectInfoListBySourceCode(ListCode)
            ' The raw value is the fallback. For example, value "EUR" with a list item whose Code
            ' is "EUR" and Description is "Euro" shows "Euro", while an unmatched "XYZ" shows
            ' "XYZ".
            Dim text = ed.Value
            If TypeOf list Is IEnumerable Then
                For Each it In CType(list, IEnumerable)
                    ' List entries that do not implement IInfo are skipped.
                    Dim info = TryCast(it, IInfo)
                    If info IsNot Nothing AndAlso info.Code = ed.Value Then
                        text = info.Description
                        ' The first matching code wins, so duplicate codes later in the list are
                        ' never shown.
                        Exit For
                    End If
                Next
            End If
            Control.Text = text
        End Sub
    End Class

End Namespace
