' Stand-in for DevExpress.XtraEditors (editors, labels, buttons, panels, forms, message box) and
' DevExpress.XtraEditors.Repository / Controls / Mask: plain WinForms controls that keep the editor's value.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraEditors
    Public Enum ImageLocation
        [Default] = 0
        MiddleCenter = 1
        TopLeft = 2
        TopCenter = 3
        TopRight = 4
        MiddleLeft = 5
        MiddleRight = 6
        BottomLeft = 7
        BottomRight = 9
    End Enum

    Public Enum ImageAlignToText
        None = 0
        LeftCenter = 2
        TopLeft = 7
        TopCenter = 8
        TopRight = 9
        BottomLeft = 10
        BottomRight = 12
    End Enum

    Public Enum LabelAutoSizeMode
        [Default] = 0
        None = 1
        Horizontal = 2
        Vertical = 3
    End Enum

    Public Enum LineLocation
        [Default] = 0
        Top = 1
        Bottom = 2
        Center = 3
        Left = 4
        Right = 5
    End Enum

    Public Enum LabelLineOrientation
        [Default] = 0
        Horizontal = 1
        Vertical = 2
    End Enum

    Public Enum NavigatorButtonsTextLocation
        None = 0
        Center = 1
        Near = 2
        Far = 3
    End Enum

    Public Enum FindMode
        [Default] = 0
        Always = 1
    End Enum

    Public Enum PopupCloseMode
        Normal = 0
        Cancel = 1
        ButtonClick = 3
    End Enum

    ''' <summary>Base of the stand-in editors: a control holding an EditValue with its repository item as Properties.</summary>
    Partial Public Class BaseEdit
        Inherits Control
        Private _editValue As Object
        Private _properties As RepositoryItem

        Public Event EditValueChanged As EventHandler

        Public Sub New()
            Size = New Size(100, 20)
        End Sub

        Protected Overridable Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItem
        End Function

        Public ReadOnly Property Properties As RepositoryItem
            Get
                If _properties Is Nothing Then
                    _properties = CreateRepositoryItem()
                    _properties.OwnerEdit = Me
                End If
                Return _properties
            End Get
        End Property

        Public Overridable ReadOnly Property EditorTypeName As String
            Get
                Return Me.GetType().Name
            End Get
        End Property

        Public Property IsModified As Boolean
        Public Property EnterMoveNextControl As Boolean
        Public Property ErrorIcon As Image
        Public Property ToolTip As String
        Public Property ToolTipTitle As String
        Public Property SuperTip As SuperToolTip
        Public Property ToolTipController As ToolTipController
        Public Property MenuManager As Object
        Public Property StyleController As Object
        Public Property BorderStyle As BorderStyles
        Public ReadOnly Property LookAndFeel As New LookAndFeel.UserLookAndFeel(Me)

        <Bindable(True)>
        Public Overridable Property EditValue As Object
            Get
                Return _editValue
            End Get
            Set(value As Object)
                If Object.Equals(_editValue, value) Then Return
                _editValue = value
                OnEditValueChanged()
            End Set
        End Property

        Protected Overridable Sub OnEditValueChanged()
            IsModified = True
            ShowValue()
            RaiseEvent EditValueChanged(Me, EventArgs.Empty)
        End Sub

        ''' <summary>Puts the value into the inner WinForms control; each editor overrides it.</summary>
        Protected Overridable Sub ShowValue()
        End Sub

        Public Overrides Property Text As String
            Get
                Return If(_editValue Is Nothing OrElse _editValue Is DBNull.Value, String.Empty, Properties.FormatValue(_editValue))
            End Get
            Set(value As String)
                EditValue = value
            End Set
        End Property

        Public Overridable Sub SelectAll()
        End Sub
        Public Sub BeginUpdate()
        End Sub
        Public Sub EndUpdate()
            ShowValue()
        End Sub
        Public Sub UpdateDisplayText()
            ShowValue()
        End Sub
        Public Overridable ReadOnly Property IsPopupOpen As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overridable Sub ShowPopup()
        End Sub
        Public Overridable Sub ClosePopup()
        End Sub
        Public Sub BeginInit()
        End Sub
        Public Sub EndInit()
        End Sub

        Protected Sub RaiseModified()
        End Sub

        ''' <summary>Called when the editor gets the focus.</summary>
        Protected Overridable Sub OnEditorEnter(e As EventArgs)
        End Sub

        Protected Overrides Sub OnEnter(e As EventArgs)
            MyBase.OnEnter(e)
            OnEditorEnter(e)
        End Sub

        Protected Friend Overridable Sub OnPropertiesChanged()
            ShowValue()
        End Sub
    End Class

    ''' <summary>A text box editor.</summary>
    Partial Public Class TextEdit
        Inherits BaseEdit
        Protected ReadOnly Box As New TextBox With {.Dock = DockStyle.Fill, .BorderStyle = Windows.Forms.BorderStyle.FixedSingle}
        Private _showing As Boolean

        Public Sub New()
            Controls.Add(Box)
            AddHandler Box.TextChanged, AddressOf Box_TextChanged
            AddHandler Box.KeyDown, Sub(s, e) OnKeyDown(e)
            AddHandler Box.KeyPress, Sub(s, e) OnKeyPress(e)
            AddHandler Box.Enter, Sub(s, e) OnEnter(e)
            AddHandler Box.Leave, Sub(s, e) OnLeave(e)
            AddHandler Box.DoubleClick, Sub(s, e) OnDoubleClick(e)
            AddHandler Box.MouseUp, Sub(s, e) OnMouseUp(e)
            AddHandler Box.Validating, Sub(s, e) OnValidating(e)
            AddHandler Box.Validated, Sub(s, e) OnValidated(e)
        End Sub

        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemTextEdit
        End Function

        Public Shadows ReadOnly Property Properties As RepositoryItemTextEdit
            Get
                Return CType(MyBase.Properties, RepositoryItemTextEdit)
            End Get
        End Property

        Private Sub Box_TextChanged(sender As Object, e As EventArgs)
            If _showing Then Return
            MyBase.EditValue = Box.Text
            RaiseModified()
        End Sub

        Protected Overrides Sub ShowValue()
            _showing = True
            Try
                Box.ReadOnly = Properties.ReadOnly
                ' A MaxLength of 0 becomes the WinForms 32767-character cap here, while in
                ' DevExpress a MaxLength of 0 leaves the length unlimited.
                Box.MaxLength = If(Properties.MaxLength > 0, Properties.MaxLength, 32767)
                Box.CharacterCasing = Properties.CharacterCasing
                ' Only UseSystemPasswordChar is applied to the box. PasswordChar is never read, so
                ' setting it masks nothing here, unlike DevExpress, where it hides the typed
                ' characters.
                If Properties.UseSystemPasswordChar Then Box.UseSystemPasswordChar = True
                If Not Properties.Appearance.BackColor.IsEmpty Then Box.BackColor = Properties.Appearance.BackColor
                If Not Properties.Appearance.ForeColor.IsEmpty Then Box.ForeColor = Properties.Appearance.ForeColor
                Dim t = Text
                If Box.Text <> t Then Box.Text = t
            Finally
                _showing = False
            End Try
        End Sub

        Public Property SelectionStart As Integer
            Get
                Return Box.SelectionStart
            End Get
            Set(value As Integer)
                Box.SelectionStart = value
            End Set
        End Property

        Public Overrides Sub SelectAll()
            Box.SelectAll()
        End Sub

    End Class

    ''' <summary>A text box with buttons; a click raises ButtonClick / ButtonPressed.</summary>
    Partial Public Class ButtonEdit
        Inherits TextEdit
        Private ReadOnly _buttonPanel As New FlowLayoutPanel With {.Dock = DockStyle.Right, .AutoSize = True, .WrapContents = False, .Margin = Padding.Empty}

        Public Event ButtonClick As ButtonPressedEventHandler

        Public Sub New()
            Controls.Add(_buttonPanel)
            _buttonPanel.BringToFront()
            Box.BringToFront()
        End Sub

        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemButtonEdit
        End Function

        Public Shadows ReadOnly Property Properties As RepositoryItemButtonEdit
            Get
                Return CType(MyBase.Properties, RepositoryItemButtonEdit)
            End Get
        End Property

        Protected Overrides Sub ShowValue()
            MyBase.ShowValue()
            Box.ReadOnly = Properties.ReadOnly OrElse Properties.TextEditStyle = TextEditStyles.DisableTextEditor
            RebuildButtons()
        End Sub

        Private _shownButtons As String
        Friend Sub RebuildButtons()
            Dim sig = String.Join(",", Properties.Buttons.Select(Function(b) String.Format("{0}:{1}:{2}:{3}", b.GetHashCode(), b.Visible, b.Enabled, b.Caption)))
            If sig = _shownButtons AndAlso _buttonPanel.Controls.Count > 0 Then Return
            _shownButtons = sig
            _buttonPanel.Controls.Clear()
            For Each eb In Properties.Buttons
                If Not eb.Visible Then Continue For
                ' Each button takes a fixed 22-pixel width, or its measured text width.
                ' EditorButton.Width and IsLeft are never read, so every button sits on the right
                ' edge. In DevExpress, IsLeft places a button on the left and Width sets its size.
                Dim b As New Button With {.Width = 22, .Height = Math.Max(18, Height - 2), .Margin = Padding.Empty, .Tag = eb, .Enabled = eb.Enabled,
                    .Text = eb.DisplayText, .FlatStyle = FlatStyle.Flat}
                If eb.Image IsNot Nothing Then b.Image = eb.Image : b.Text = ""
                If b.Text.Length > 2 Then b.Width = TextRenderer.MeasureText(b.Text, b.Font).Width + 8
                Dim button = eb
                AddHandler b.Click, Sub() PerformClick(button)
                _buttonPanel.Controls.Add(b)
            Next
        End Sub

        ''' <summary>Acts as a click on the given button.</summary>
        Public Sub PerformClick(button As EditorButton)
            Dim e As New ButtonPressedEventArgs(button)
            OnClickButton(New Drawing.EditorButtonObjectInfoArgs(button, Properties.Appearance))
            RaiseEvent ButtonClick(Me, e)
            Properties.RaiseButtonClick(Me, e)
        End Sub

        Protected Overridable Sub OnClickButton(buttonInfo As Drawing.EditorButtonObjectInfoArgs)
        End Sub
    End Class

    Partial Public Class MemoEdit
        Inherits TextEdit
        Public Property UseOptimizedRendering As Boolean
        Public Sub New()
            Box.Multiline = True
            Box.ScrollBars = ScrollBars.Vertical
            Box.AcceptsReturn = True
        End Sub
        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemMemoEdit
        End Function
        Public Shadows ReadOnly Property Properties As RepositoryItemMemoEdit
            Get
                Return CType(MyBase.Properties, RepositoryItemMemoEdit)
            End Get
        End Property
    End Class

    Partial Public Class DateEdit
        Inherits ButtonEdit
        ''' <summary>
        ''' DateEdit keeps the RepositoryItemButtonEdit with its default ellipsis button, and
        ''' OnClickButton is not overridden. Clicking therefore opens no calendar, and Properties is
        ''' not a RepositoryItemDateEdit, unlike the DevExpress DateEdit.
        ''' </summary>
        Public Property DateTime As Date
            Get
                Return If(TypeOf EditValue Is Date, CDate(EditValue), Date.MinValue)
            End Get
            Set(value As Date)
                EditValue = value
            End Set
        End Property
    End Class

    Partial Public Class HyperLinkEdit
        Inherits ButtonEdit
        Public Event OpenLink As OpenLinkEventHandler
        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemHyperLinkEdit
        End Function
        Public Shadows ReadOnly Property Properties As RepositoryItemHyperLinkEdit
            Get
                Return CType(MyBase.Properties, RepositoryItemHyperLinkEdit)
            End Get
        End Property
        Public Sub New()
            Box.ReadOnly = True
            Box.ForeColor = Color.Blue
            Box.Cursor = Cursors.Hand
            AddHandler Box.Click, Sub() ShowBrowser()
        End Sub
        ''' <summary>Raises OpenLink for the shown link.</summary>
        Public Sub ShowBrowser()
            Dim e As New OpenLinkEventArgs(If(EditValue, Text))
            ' The stub only raises OpenLink and never reads Handled. It never opens the link
            ' itself, while DevExpress starts the link when no handler sets Handled.
            RaiseEvent OpenLink(Me, e)
            Properties.RaiseOpenLink(Me, e)
        End Sub
    End Class

    Partial Public Class ComboBoxEdit
        Inherits ButtonEdit
        Public Sub New()
            Properties.Buttons.Add(New EditorButton(ButtonPredefines.Combo))
        End Sub
        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemComboBox
        End Function
        Public Shadows ReadOnly Property Properties As RepositoryItemComboBox
            Get
                Return CType(MyBase.Properties, RepositoryItemComboBox)
            End Get
        End Property
        Public Property SelectedIndex As Integer
            Get
                Return Properties.Items.IndexOf(EditValue)
            End Get
            Set(value As Integer)
                EditValue = If(value >= 0 AndAlso value < Properties.Items.Count, Properties.Items(value), Nothing)
            End Set
        End Property
        Public Property SelectedItem As Object
            Get
                Return EditValue
            End Get
            Set(value As Object)
                EditValue = value
            End Set
        End Property
        Protected Overrides Sub OnClickButton(buttonInfo As Drawing.EditorButtonObjectInfoArgs)
            ShowPopup()
        End Sub
        Public Overrides Sub ShowPopup()
            Dim cm As New ContextMenuStrip
            For Each it In Properties.Items
                Dim item = it
                cm.Items.Add(Convert.ToString(it), Nothing, Sub() EditValue = item)
            Next
            cm.Show(Me, New Point(0, Height))
        End Sub
    End Class

    Partial Public Class ColorEdit
        Inherits ButtonEdit
        Public Property Color As Color
            Get
                Return If(TypeOf EditValue Is Color, CType(EditValue, Color), Color.Empty)
            End Get
            Set(value As Color)
                EditValue = value
            End Set
        End Property
        Public Sub New()
            Properties.Buttons.Add(New EditorButton(ButtonPredefines.Combo))
        End Sub
        Protected Overrides Sub OnClickButton(buttonInfo As Drawing.EditorButtonObjectInfoArgs)
            ' The button opens the modal WinForms ColorDialog instead of the drop-down color
            ' palette that the DevExpress ColorEdit shows.
            Using dlg As New ColorDialog With {.Color = Color}
                If dlg.ShowDialog(Me) = DialogResult.OK Then Color = dlg.Color
            End Using
        End Sub
    End Class

    ''' <summary>A lookup editor over Properties.DataSource with Display/ValueMember.</summary>
    Partial Public Class LookUpEditBase
        Inherits ButtonEdit
        Implements Utils.Win.IPopupControl

        Public ReadOnly Property PopupWindow As Control Implements Utils.Win.IPopupControl.PopupWindow
            Get
                Return _popupWindow
            End Get
        End Property

        Public Overrides ReadOnly Property IsPopupOpen As Boolean
            Get
                Return _popupWindow IsNot Nothing
            End Get
        End Property

        Private Function AllowMouseClick(control As Control, mousePosition As Point) As Boolean Implements Utils.Win.IPopupControl.AllowMouseClick
            Return True
        End Function

        Private Sub ClosePopupCore() Implements Utils.Win.IPopupControl.ClosePopup
            _popupWindow?.Close()
        End Sub
        Public Event Popup As EventHandler

        Public Sub New()
            Properties.Buttons.Add(New EditorButton(ButtonPredefines.Combo))
        End Sub

        Protected Overrides Sub ShowValue()
            MyBase.ShowValue()
            ' The text box is read-only in every case here, so typing to search or autocomplete a
            ' row is not possible, unlike the DevExpress lookup editors with the standard
            ' TextEditStyle.
            Box.ReadOnly = True
        End Sub

        Public Overrides Property Text As String
            Get
                Return Convert.ToString(GetDisplayValueByKeyValue(EditValue))
            End Get
            Set(value As String)
                MyBase.Text = value
            End Set
        End Property

        Public Overridable Function GetDisplayValueByKeyValue(keyValue As Object) As Object
            Dim p = CType(MyBase.Properties, RepositoryItemLookUpEditBase)
            Dim row = p.GetRowByKeyValue(keyValue)
            If row Is Nothing Then Return If(keyValue, p.NullText)
            Return p.GetMemberValue(row, p.DisplayMember)
        End Function

        Private _popupWindow As Form

        Protected Overridable Sub OnPopupShown()
        End Sub

        Protected Overridable Sub OnPopupClosed(closeMode As PopupCloseMode)
        End Sub

        Protected Overrides Sub OnClickButton(buttonInfo As Drawing.EditorButtonObjectInfoArgs)
            If buttonInfo.Button.Kind = ButtonPredefines.Combo Then ShowPopup()
        End Sub

        ''' <summary>Shows the rows in a small picker window; the chosen row's value member becomes EditValue.</summary>
        Public Overrides Sub ShowPopup()
            Dim p = CType(MyBase.Properties, RepositoryItemLookUpEditBase)
            Using f As New Popup.PopupSearchLookUpEditForm With {.FormBorderStyle = FormBorderStyle.SizableToolWindow, .StartPosition = FormStartPosition.Manual,
                .Location = PointToScreen(New Point(0, Height)), .Size = If(p.PopupFormSize.IsEmpty, New Size(Math.Max(Width, 300), 250), p.PopupFormSize),
                .Text = p.NullText}
                ' The grid binds straight to DataSource and shows all of its columns. The Columns
                ' of RepositoryItemLookUpEdit and the View of RepositoryItemSearchLookUpEdit are
                ' not used, and there is no search box, unlike the DevExpress popups.
                Dim grid As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .SelectionMode = DataGridViewSelectionMode.FullRowSelect,
                    .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells, .DataSource = p.DataSource}
                f.Controls.Add(grid)
                Dim chosen As Object = Nothing
                Dim accepted = False
                AddHandler grid.CellDoubleClick, Sub() If grid.CurrentRow IsNot Nothing Then chosen = grid.CurrentRow.DataBoundItem : accepted = True : f.Close()
                AddHandler grid.KeyDown, Sub(s, e) If e.KeyCode = Keys.Enter AndAlso grid.CurrentRow IsNot Nothing Then chosen = grid.CurrentRow.DataBoundItem : accepted = True : f.Close()
                RaiseEvent Popup(Me, EventArgs.Empty)
                _popupWindow = f
                AddHandler f.Shown, Sub() OnPopupShown()
                ' ShowDialog makes the picker modal and blocks until it closes. The DevExpress
                ' lookup popup is a non-modal drop-down.
                f.ShowDialog(Me)
                _popupWindow = Nothing
                OnPopupClosed(If(accepted, PopupCloseMode.Normal, PopupCloseMode.Cancel))
                If accepted AndAlso chosen IsNot Nothing Then EditValue = p.GetMemberValue(If(TypeOf chosen Is DataRowView, CType(chosen, DataRowView).Row, chosen), p.ValueMember)
            End Using
        End Sub
    End Class

    Partial Public Class LookUpEdit
        Inherits LookUpEditBase
        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemLookUpEdit
        End Function
        Public Shadows ReadOnly Property Properties As RepositoryItemLookUpEdit
            Get
                Return CType(MyBase.Properties, RepositoryItemLookUpEdit)
            End Get
        End Property
    End Class

    Partial Public Class GridLookUpEditBase
        Inherits LookUpEditBase
    End Class

    Partial Public Class SearchLookUpEdit
        Inherits GridLookUpEditBase
        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemSearchLookUpEdit
        End Function
        Public Shadows ReadOnly Property Properties As RepositoryItemSearchLookUpEdit
            Get
                Return CType(MyBase.Properties, RepositoryItemSearchLookUpEdit)
            End Get
        End Property
    End Class

    Partial Public Class CheckEdit
        Inherits BaseEdit
        Private ReadOnly _box As New CheckBox With {.Dock = DockStyle.Fill}
        Private _showing As Boolean
        Public Event CheckedChanged As EventHandler
        Public Event CheckStateChanged As EventHandler

        Public Sub New()
            Controls.Add(_box)
            AddHandler _box.CheckStateChanged, AddressOf Box_Changed
        End Sub

        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemCheckEdit
        End Function

        Public Shadows ReadOnly Property Properties As RepositoryItemCheckEdit
            Get
                Return CType(MyBase.Properties, RepositoryItemCheckEdit)
            End Get
        End Property

        Private Sub Box_Changed(sender As Object, e As EventArgs)
            If _showing Then Return
            Select Case _box.CheckState
                Case Windows.Forms.CheckState.Checked : MyBase.EditValue = Properties.ValueChecked
                Case Windows.Forms.CheckState.Unchecked : MyBase.EditValue = Properties.ValueUnchecked
                Case Else : MyBase.EditValue = Properties.ValueGrayed
            End Select
            RaiseEvent CheckedChanged(Me, EventArgs.Empty)
            RaiseEvent CheckStateChanged(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub ShowValue()
            _showing = True
            Try
                _box.Text = Properties.Caption
                _box.ThreeState = Properties.AllowGrayed
                _box.Enabled = Not Properties.ReadOnly
                _box.CheckState = CheckState
            Finally
                _showing = False
            End Try
        End Sub

        Public Property CheckState As Windows.Forms.CheckState
            Get
                If Object.Equals(EditValue, Properties.ValueChecked) OrElse (TypeOf EditValue Is Boolean AndAlso CBool(EditValue)) Then Return Windows.Forms.CheckState.Checked
                If Properties.AllowGrayed AndAlso (EditValue Is Nothing OrElse Object.Equals(EditValue, Properties.ValueGrayed)) Then Return Windows.Forms.CheckState.Indeterminate
                Return Windows.Forms.CheckState.Unchecked
            End Get
            Set(value As Windows.Forms.CheckState)
                EditValue = If(value = Windows.Forms.CheckState.Checked, Properties.ValueChecked, If(value = Windows.Forms.CheckState.Unchecked, Properties.ValueUnchecked, Properties.ValueGrayed))
            End Set
        End Property

        Public Property Checked As Boolean
            Get
                Return CheckState = Windows.Forms.CheckState.Checked
            End Get
            Set(value As Boolean)
                CheckState = If(value, Windows.Forms.CheckState.Checked, Windows.Forms.CheckState.Unchecked)
            End Set
        End Property

        Public Overrides Property Text As String
            Get
                Return Properties.Caption
            End Get
            Set(value As String)
                Properties.Caption = value
                ShowValue()
            End Set
        End Property
    End Class

    Partial Public Class ToggleSwitch
        Inherits CheckEdit
    End Class

    Partial Public Class RadioGroup
        Inherits BaseEdit
        ''' <summary>
        ''' All items flow in one FlowLayoutPanel. Properties.Columns is never read, so the
        ''' DevExpress arrangement of items into that many columns does not happen here.
        ''' </summary>
        Private ReadOnly _panel As New FlowLayoutPanel With {.Dock = DockStyle.Fill}
        Public Event SelectedIndexChanged As EventHandler
        Public Sub New()
            Controls.Add(_panel)
        End Sub
        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemRadioGroup
        End Function
        Public Shadows ReadOnly Property Properties As RepositoryItemRadioGroup
            Get
                Return CType(MyBase.Properties, RepositoryItemRadioGroup)
            End Get
        End Property
        Protected Overrides Sub ShowValue()
            _panel.Controls.Clear()
            For Each it In Properties.Items
                Dim item = it
                Dim rb As New RadioButton With {.Text = item.Description, .AutoSize = True, .Checked = Object.Equals(item.Value, EditValue), .Enabled = item.Enabled AndAlso Not Properties.ReadOnly}
                AddHandler rb.CheckedChanged, Sub() If rb.Checked AndAlso Not Object.Equals(EditValue, item.Value) Then EditValue = item.Value : RaiseEvent SelectedIndexChanged(Me, EventArgs.Empty)
                _panel.Controls.Add(rb)
            Next
        End Sub
        Public Property SelectedIndex As Integer
            Get
                For i = 0 To Properties.Items.Count - 1
                    If Object.Equals(Properties.Items(i).Value, EditValue) Then Return i
                Next
                Return -1
            End Get
            Set(value As Integer)
                If value >= 0 AndAlso value < Properties.Items.Count Then EditValue = Properties.Items(value).Value
            End Set
        End Property
    End Class

    Partial Public Class ProgressBarControl
        Inherits BaseEdit
        Private ReadOnly _bar As New ProgressBar With {.Dock = DockStyle.Fill}
        Public Sub New()
            Controls.Add(_bar)
        End Sub
        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemProgressBar
        End Function
        Public Shadows ReadOnly Property Properties As RepositoryItemProgressBar
            Get
                Return CType(MyBase.Properties, RepositoryItemProgressBar)
            End Get
        End Property
        Protected Overrides Sub ShowValue()
            ' Only Minimum, Maximum and the position reach the WinForms bar. ShowTitle,
            ' PercentView, ProgressKind and Step are ignored, so no percentage text or vertical
            ' bar appears, unlike DevExpress.
            _bar.Minimum = Properties.Minimum : _bar.Maximum = Math.Max(Properties.Minimum, Properties.Maximum)
            Dim v As Integer
            Integer.TryParse(Convert.ToString(EditValue), v)
            _bar.Value = Math.Min(_bar.Maximum, Math.Max(_bar.Minimum, v))
        End Sub
        Public Property Position As Integer
            Get
                Return _bar.Value
            End Get
            Set(value As Integer)
                EditValue = value
            End Set
        End Property
    End Class

    ''' <summary>An image editor: shows EditValue (Image or image bytes) in a picture box.</summary>
    Partial Public Class PictureEdit
        Inherits BaseEdit
        ''' <summary>
        ''' The picture is always shown with Zoom, and Properties.SizeMode is never read. DevExpress
        ''' honours SizeMode, and its default is Clip.
        ''' </summary>
        Protected ReadOnly Picture As New PictureBox With {.Dock = DockStyle.Fill, .SizeMode = PictureBoxSizeMode.Zoom}
        Public Sub New()
            Controls.Add(Picture)
            AddHandler Picture.Click, Sub(s, e) OnClick(e)
            AddHandler Picture.DoubleClick, Sub(s, e) OnDoubleClick(e)
        End Sub
        Protected Overrides Function CreateRepositoryItem() As RepositoryItem
            Return New RepositoryItemPictureEdit
        End Function
        Public Shadows ReadOnly Property Properties As RepositoryItemPictureEdit
            Get
                Return CType(MyBase.Properties, RepositoryItemPictureEdit)
            End Get
        End Property
        Public Property Image As Image
            Get
                Return Picture.Image
            End Get
            Set(value As Image)
                EditValue = value
            End Set
        End Property
        Protected Overrides Sub ShowValue()
            Picture.Image = RepositoryItemPictureEdit.ToImage(EditValue)
        End Sub
    End Class

    Partial Public Class ImageEdit
        Inherits PictureEdit
    End Class

    ''' <summary>A label; AllowHtmlString text shows without its tags.</summary>
    Partial Public Class LabelControl
        Inherits Label
        Public Sub New()
            AutoSize = True
        End Sub
        Public ReadOnly Property Appearance As New LabelControlAppearanceObject
        Public Property AllowHtmlString As Boolean
        Public Property AutoSizeMode As LabelAutoSizeMode
        Public Property LineVisible As Boolean
        Public Property LineLocation As LineLocation
        Public Property LineOrientation As LabelLineOrientation
        Public Property LineColor As Color
        Public Property LineStyle As Drawing2D.DashStyle
        Public Property ShowLineShadow As Boolean
        Public Property ImageAlignToText As ImageAlignToText
        Public Property SuperTip As SuperToolTip
        Public Property ToolTip As String
        Public Property ToolTipTitle As String
        Public Property ToolTipController As ToolTipController
        Public Property StyleController As Object
        Public ReadOnly Property LookAndFeel As New LookAndFeel.UserLookAndFeel(Me)
        Public Event HyperlinkClick As HyperlinkClickEventHandler

        Public Overrides Property Text As String
            Get
                Return MyBase.Text
            End Get
            Set(value As String)
                MyBase.Text = If(AllowHtmlString AndAlso value IsNot Nothing, System.Text.RegularExpressions.Regex.Replace(value, "<[^>]+>", ""), value)
                _rawText = value
            End Set
        End Property
        Private _rawText As String

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            If Not Appearance.BackColor.IsEmpty Then BackColor = Appearance.BackColor
            If Not Appearance.ForeColor.IsEmpty Then ForeColor = Appearance.ForeColor
            If Appearance.Options.UseFont Then Font = Appearance.Font
            If Appearance.Image IsNot Nothing Then Image = Appearance.Image
            MyBase.OnPaint(e)
            If LineVisible Then
                Using p As New Pen(If(LineColor.IsEmpty, Color.Gray, LineColor))
                    ' Top draws the line at the top edge, and every other LineLocation, Center
                    ' included, draws it at the bottom edge. The line is always horizontal and
                    ' ignores LineOrientation and LineStyle, unlike the DevExpress label.
                    Dim y = If(LineLocation = LineLocation.Top, 0, Height - 1)
                    e.Graphics.DrawLine(p, 0, y, Width, y)
                End Using
            End If
        End Sub

        Protected Overrides Sub OnClick(e As EventArgs)
            MyBase.OnClick(e)
            If AllowHtmlString AndAlso _rawText IsNot Nothing Then
                ' A click anywhere on the label raises HyperlinkClick with the first href found in
                ' the raw text. DevExpress raises it only when the link text itself is clicked.
                Dim m = System.Text.RegularExpressions.Regex.Match(_rawText, "<href\s*=\s*([^>]+)>", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                If m.Success Then RaiseEvent HyperlinkClick(Me, New HyperlinkClickEventArgs With {.Link = m.Groups(1).Value.Trim(""""c)})
            End If
        End Sub
    End Class

    Partial Public Class LabelControlAppearanceObject
        Inherits AppearanceObject
        Public Property HoverImage As Image
        Public Property ImageAlign As ContentAlignment
        Public Property ImageIndex As Integer = -1
        Public Property ImageList As Object
    End Class

    Partial Public Class SimpleButton
        Inherits Button
        Public ReadOnly Property Appearance As New AppearanceObject
        Public ReadOnly Property LookAndFeel As New LookAndFeel.UserLookAndFeel(Me)
        Public Property ButtonStyle As BorderStyles
        Public Property ImageLocation As ImageLocation
        Public Property SuperTip As SuperToolTip
        Public Property ToolTip As String
        Public Property ToolTipTitle As String
        Public Property AllowGlyphSkinning As DefaultBoolean
        Public Property StyleController As Object
        Public Property ShowFocusRectangle As DefaultBoolean
        Public Property AllowHtmlDraw As DefaultBoolean
        Public Property Shortcut As KeyShortcut
        Protected Overrides Sub OnPaint(pevent As PaintEventArgs)
            If Not Appearance.BackColor.IsEmpty Then BackColor = Appearance.BackColor
            If Not Appearance.ForeColor.IsEmpty Then ForeColor = Appearance.ForeColor
            MyBase.OnPaint(pevent)
        End Sub
    End Class

    Partial Public Class PanelControl
        Inherits Panel
        Implements ISupportInitialize
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
        Public ReadOnly Property Appearance As New AppearanceObject
        Public ReadOnly Property LookAndFeel As New LookAndFeel.UserLookAndFeel(Me)
        Public Shadows Property BorderStyle As BorderStyles
        Public Property ContentImage As Image
        Public Property AllowTouchScroll As Boolean
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            If Not Appearance.BackColor.IsEmpty AndAlso Appearance.Options.UseBackColor Then BackColor = Appearance.BackColor
            MyBase.OnPaint(e)
            If ContentImage IsNot Nothing Then e.Graphics.DrawImage(ContentImage, 0, 0)
            If BorderStyle <> BorderStyles.NoBorder Then ControlPaint.DrawBorder(e.Graphics, ClientRectangle, SystemColors.ControlDark, ButtonBorderStyle.Solid)
        End Sub
    End Class

    Partial Public Class GroupControl
        Inherits PanelControl
        Public Property ShowCaption As Boolean = True
        Public Property CaptionImage As Image
        Public Sub New()
            Padding = New Padding(2, 20, 2, 2)
        End Sub
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            If ShowCaption Then
                e.Graphics.FillRectangle(SystemBrushes.ControlLight, 0, 0, Width, 18)
                TextRenderer.DrawText(e.Graphics, Text, Font, New Point(4, 2), ForeColor)
            End If
        End Sub
        <Browsable(True)>
        Public Overrides Property Text As String
            Get
                Return MyBase.Text
            End Get
            Set(value As String)
                MyBase.Text = value
                Invalidate()
            End Set
        End Property
    End Class

    Partial Public Class SplitGroupPanel
        Inherits GroupControl
        Public Sub New()
            ShowCaption = False
            Padding = Padding.Empty
            Dock = DockStyle.Fill
        End Sub
    End Class

    ''' <summary>Two panels side by side (or one above the other when Horizontal is False).</summary>
    Partial Public Class SplitContainerControl
        Inherits Control
        Implements ISupportInitialize
        Private ReadOnly _split As New SplitContainer With {.Dock = DockStyle.Fill}
        Public ReadOnly Property Panel1 As New SplitGroupPanel
        Public ReadOnly Property Panel2 As New SplitGroupPanel
        Public ReadOnly Property LookAndFeel As New LookAndFeel.UserLookAndFeel(Me)

        Public Sub New()
            _split.Panel1.Controls.Add(Panel1)
            _split.Panel2.Controls.Add(Panel2)
            Controls.Add(_split)
        End Sub

        Public Property Horizontal As Boolean
            Get
                Return _split.Orientation = Orientation.Vertical
            End Get
            Set(value As Boolean)
                _split.Orientation = If(value, Orientation.Vertical, Orientation.Horizontal)
            End Set
        End Property

        Public Property SplitterPosition As Integer
            Get
                Return _split.SplitterDistance
            End Get
            Set(value As Integer)
                Try
                    _split.SplitterDistance = Math.Max(0, value)
                Catch ex As Exception
                End Try
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Partial Public Class XtraUserControl
        Inherits UserControl
        Public ReadOnly Property Appearance As New AppearanceObject
        Public ReadOnly Property LookAndFeel As New LookAndFeel.UserLookAndFeel(Me)
    End Class

    Public Enum FormBorderEffect
        [Default] = 0
        None = 1
        Glow = 3
    End Enum

    Partial Public Class XtraForm
        Inherits Form
        Public ReadOnly Property Appearance As New AppearanceObject
        Public ReadOnly Property LookAndFeel As New LookAndFeel.UserLookAndFeel(Me)
        Public Property FormBorderEffect As FormBorderEffect
    End Class

    ''' <summary>A list of items to pick one from.</summary>
    Partial Public Class ListBoxControl
        Inherits ListBox
        Implements ISupportInitialize
        Public Property StyleController As Object
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraEditors.Controls
    Public Enum ButtonPredefines
        Ellipsis = 0
        Delete = 1
        OK = 2
        Plus = 3
        Minus = 4
        Down = 7
        Up = 8
        Left = 9
        Right = 10
        Combo = 11
        Close = 12
        Separator = 13
        Glyph = 14
        Search = 15
        Clear = 16
        DropDown = 17
    End Enum

    Public Enum TextEditStyles
        Standard = 0
        DisableTextEditor = 1
    End Enum

    Public Enum CheckStyles
        Standard = 0
        Radio = 1
        Style14 = 16
    End Enum

    Public Enum ProgressKind
        Horizontal = 0
        Vertical = 1
    End Enum

    Public Enum ProgressViewStyle
        [Default] = 0
        Solid = 2
    End Enum

    Public Enum ExceptionMode
        DisplayError = 0
        ThrowException = 1
        NoAction = 2
    End Enum

    Public Enum PictureSizeMode
        Clip = 0
        Zoom = 2
    End Enum

    ''' <summary>A button of a ButtonEdit: kind, caption, image, tag.</summary>
    Partial Public Class EditorButton
        Public Sub New()
            Me.New(ButtonPredefines.Ellipsis)
        End Sub
        Public Sub New(kind As ButtonPredefines)
            Me.Kind = kind
        End Sub
        Public Sub New(kind As ButtonPredefines, caption As String)
            Me.Kind = kind
            Me.Caption = caption
        End Sub
        Public Sub New(kind As ButtonPredefines, caption As String, width As Integer, enabled As Boolean, visible As Boolean, isLeft As Boolean,
                       imageLocation As XtraEditors.ImageLocation, image As Image)
            Me.Kind = kind : Me.Caption = caption : Me.Width = width : Me.Enabled = enabled : Me.Visible = visible
            Me.IsLeft = isLeft : Me.ImageLocation = imageLocation : Me.Image = image
        End Sub
        Public Sub New(kind As ButtonPredefines, caption As String, width As Integer, enabled As Boolean, visible As Boolean, isLeft As Boolean,
                       imageLocation As XtraEditors.ImageLocation, image As Image, shortcut As KeyShortcut, appearance As AppearanceObject,
                       toolTip As String, tag As Object, superTip As SuperToolTip, enableImageTransparency As Boolean)
            Me.New(kind, caption, width, enabled, visible, isLeft, imageLocation, image)
            Me.Shortcut = shortcut : Me.ToolTip = toolTip : Me.Tag = tag : Me.SuperTip = superTip
        End Sub
        Public Property Kind As ButtonPredefines
        Public Property Caption As String = String.Empty
        Public Property Width As Integer = -1
        Public Property Enabled As Boolean = True
        Public Property Visible As Boolean = True
        Public Property IsLeft As Boolean
        Public Property ImageLocation As XtraEditors.ImageLocation
        Public Property Image As Image
        Public Property Shortcut As KeyShortcut
        Public Property ToolTip As String
        Public Property Tag As Object
        Public Property SuperTip As SuperToolTip
        Public ReadOnly Property Appearance As New AppearanceObject
        Public Property Index As Integer
        Public ReadOnly Property DisplayText As String
            Get
                If Caption <> "" Then Return Caption
                ' Predefined kinds become short text characters on a plain button here, where
                ' DevExpress draws glyphs.
                Select Case Kind
                    Case ButtonPredefines.Ellipsis : Return "..."
                    Case ButtonPredefines.Plus : Return "+"
                    Case ButtonPredefines.Minus : Return "-"
                    Case ButtonPredefines.Delete, ButtonPredefines.Close, ButtonPredefines.Clear : Return "x"
                    Case ButtonPredefines.Combo, ButtonPredefines.Down, ButtonPredefines.DropDown : Return "v"
                    Case ButtonPredefines.Up : Return "^"
                    Case ButtonPredefines.Left : Return "<"
                    Case ButtonPredefines.Right : Return ">"
                    Case ButtonPredefines.OK : Return "OK"
                    Case ButtonPredefines.Search : Return "?"
                    Case Else : Return ""
                End Select
            End Get
        End Property
    End Class

    Partial Public Class EditorButtonCollection
        Inherits System.Collections.ObjectModel.Collection(Of EditorButton)
        Public Sub AddRange(buttons As EditorButton())
            For Each b In buttons
                Add(b)
            Next
        End Sub
        Public ReadOnly Property VisibleCount As Integer
            Get
                Return Me.Where(Function(b) b.Visible).Count()
            End Get
        End Property
        Protected Overrides Sub InsertItem(index As Integer, item As EditorButton)
            MyBase.InsertItem(index, item)
            For i = 0 To Count - 1
                Me(i).Index = i
            Next
        End Sub
    End Class

    Partial Public Class ButtonPressedEventArgs
        Inherits EventArgs
        Public Sub New(button As EditorButton)
            Me.Button = button
        End Sub
        Public ReadOnly Property Button As EditorButton
    End Class

    Public Delegate Sub ButtonPressedEventHandler(sender As Object, e As ButtonPressedEventArgs)

    Partial Public Class OpenLinkEventArgs
        Inherits EventArgs
        Public Sub New(editValue As Object)
            Me.EditValue = editValue
        End Sub
        Public Property EditValue As Object
        Public Property Handled As Boolean
    End Class

    Public Delegate Sub OpenLinkEventHandler(sender As Object, e As OpenLinkEventArgs)

    Partial Public Class ExceptionEventArgs
        Inherits EventArgs
        Public Sub New(errorText As String, ex As Exception)
            Me.ErrorText = errorText
            Exception = ex
        End Sub
        Public Property ErrorText As String
        Public Property Exception As Exception
        Public Property ExceptionMode As ExceptionMode
        Public Property WindowCaption As String
    End Class

    Partial Public Class InvalidValueExceptionEventArgs
        Inherits ExceptionEventArgs
        Public Sub New(errorText As String, value As Object)
            MyBase.New(errorText, Nothing)
            Me.Value = value
        End Sub
        Public ReadOnly Property Value As Object
    End Class

    Public Delegate Sub InvalidValueExceptionEventHandler(sender As Object, e As InvalidValueExceptionEventArgs)

    Partial Public Class EditorValueException
        Inherits Exception
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(innerException As Exception, message As String)
            MyBase.New(message, innerException)
        End Sub
    End Class

    Partial Public Class ImageComboBoxItem
        Public Sub New()
        End Sub
        Public Sub New(value As Object)
            Me.Value = value : Description = Convert.ToString(value)
        End Sub
        Public Sub New(value As Object, imageIndex As Integer)
            Me.New(value)
            Me.ImageIndex = imageIndex
        End Sub
        Public Sub New(description As String, value As Object)
            Me.Description = description : Me.Value = value
        End Sub
        Public Sub New(description As String, value As Object, imageIndex As Integer)
            Me.New(description, value)
            Me.ImageIndex = imageIndex
        End Sub
        Public Property Description As String
        Public Property Value As Object
        Public Property ImageIndex As Integer = -1
        Public Overrides Function ToString() As String
            Return Description
        End Function
    End Class

    Partial Public Class ImageComboBoxItemCollection
        Inherits System.Collections.ObjectModel.Collection(Of ImageComboBoxItem)
        Public Sub AddRange(items As ImageComboBoxItem())
            For Each i In items
                Add(i)
            Next
        End Sub
        Public Sub AddRange(items As Object())
            For Each i In items
                Add(If(TryCast(i, ImageComboBoxItem), New ImageComboBoxItem(i)))
            Next
        End Sub
        Public Function GetItem(value As Object) As ImageComboBoxItem
            Return Me.FirstOrDefault(Function(i) Object.Equals(i.Value, value) OrElse Convert.ToString(i.Value) = Convert.ToString(value))
        End Function
        Public Sub BeginUpdate()
        End Sub
        Public Sub EndUpdate()
        End Sub
    End Class

    Partial Public Class ComboBoxItemCollection
        Inherits List(Of Object)
        Public Sub New()
        End Sub
        Public Sub New(owner As Object)
        End Sub
        Public Overloads Sub AddRange(items As Object())
            MyBase.AddRange(items)
        End Sub
        Public Overloads Sub AddRange(items As ICollection)
            For Each i In items
                Add(i)
            Next
        End Sub
        Public Sub BeginUpdate()
        End Sub
        Public Sub EndUpdate()
        End Sub
    End Class

    Partial Public Class RadioGroupItem
        Public Sub New()
        End Sub
        Public Sub New(value As Object, description As String)
            Me.Value = value : Me.Description = description
        End Sub
        Public Sub New(value As Object, description As String, enabled As Boolean)
            Me.New(value, description)
            Me.Enabled = enabled
        End Sub
        Public Property Value As Object
        Public Property Description As String
        Public Property Enabled As Boolean = True
        Public Property Tag As Object
    End Class

    ''' <summary>The items of a radio group; its editor shows them again when items are added or cleared.</summary>
    Partial Public Class RadioGroupItemCollection
        Inherits System.Collections.ObjectModel.Collection(Of RadioGroupItem)
        Friend Owner As RepositoryItemRadioGroup
        Protected Overrides Sub InsertItem(index As Integer, item As RadioGroupItem)
            MyBase.InsertItem(index, item)
            Owner?.OwnerEdit?.OnPropertiesChanged()
        End Sub
        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            Owner?.OwnerEdit?.OnPropertiesChanged()
        End Sub
        Public Sub AddRange(items As RadioGroupItem())
            For Each i In items
                Add(i)
            Next
        End Sub
        Public Function GetItemIndexByValue(value As Object) As Integer
            For i = 0 To Count - 1
                If Object.Equals(Me(i).Value, value) Then Return i
            Next
            Return -1
        End Function
    End Class

    Partial Public Class LookUpColumnInfo
        Public Sub New()
        End Sub
        Public Sub New(fieldName As String)
            Me.FieldName = fieldName : Caption = fieldName
        End Sub
        Public Sub New(fieldName As String, caption As String)
            Me.FieldName = fieldName : Me.Caption = caption
        End Sub
        Public Property FieldName As String
        Public Property Caption As String
        Public Property Visible As Boolean = True
        Public Property Width As Integer
    End Class

    Partial Public Class LookUpColumnInfoCollection
        Inherits System.Collections.ObjectModel.Collection(Of LookUpColumnInfo)
    End Class
End Namespace

Namespace DevExpress.XtraEditors.Mask
    Public Enum MaskType
        None = 0
        DateTime = 1
        Numeric = 3
        RegEx = 4
        Simple = 6
        Custom = 7
        TimeSpan = 8
    End Enum

    Public Enum AutoCompleteType
        [Default] = 0
        None = 1
    End Enum

    ''' <summary>Edit mask settings of a text editor (kept; text is not masked while typing).</summary>
    Partial Public Class MaskProperties
        Public Property MaskType As MaskType
        Public Property EditMask As String = String.Empty
        Public Property UseMaskAsDisplayFormat As Boolean
        Public Property IgnoreMaskBlank As Boolean = True
        Public Property SaveLiteral As Boolean = True
        Public Property ShowPlaceHolders As Boolean = True
        Public Property PlaceHolder As Char = "_"c
        Public Property BeepOnError As Boolean
        Public Property AutoComplete As AutoCompleteType
        Public Property Culture As Globalization.CultureInfo

        Public Sub Assign(source As MaskProperties)
            If source Is Nothing Then Return
            MaskType = source.MaskType : EditMask = source.EditMask : UseMaskAsDisplayFormat = source.UseMaskAsDisplayFormat
            IgnoreMaskBlank = source.IgnoreMaskBlank : SaveLiteral = source.SaveLiteral : ShowPlaceHolders = source.ShowPlaceHolders
            PlaceHolder = source.PlaceHolder : BeepOnError = source.BeepOnError : AutoComplete = source.AutoComplete
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraEditors.Repository
    ''' <summary>The settings of an editor; grids use it as a column editor and CreateEditor builds the editor.</summary>
    Partial Public Class RepositoryItem
        Inherits Component
        Implements ISupportInitialize
        Friend OwnerEdit As BaseEdit
        Private _readOnly As Boolean

        Public Sub New()
        End Sub

        Public Property Name As String
        Public Property Tag As Object
        Public Property NullText As String = String.Empty
        Public Property AutoHeight As Boolean = True
        Public Property AllowHtmlDraw As DefaultBoolean
        Public Property BorderStyle As BorderStyles
        Public ReadOnly Property Appearance As New AppearanceObject
        Public ReadOnly Property AppearanceFocused As New AppearanceObject
        Public ReadOnly Property DisplayFormat As New FormatInfo
        Public ReadOnly Property EditFormat As New FormatInfo
        Public ReadOnly Property LookAndFeel As New LookAndFeel.UserLookAndFeel(Nothing)
        ''' <summary>
        ''' The stub editors never raise these repository-item events: EditValueChanged, DoubleClick
        ''' and Validating have no raiser, and Click is raised only through RaiseClick. DevExpress
        ''' raises them for the editors built from the item.
        ''' </summary>
        Public Event EditValueChanged As EventHandler
        Public Event Click As EventHandler
        Public Event DoubleClick As EventHandler
        Public Event Validating As CancelEventHandler

        Public Property [ReadOnly] As Boolean
            Get
                Return _readOnly
            End Get
            Set(value As Boolean)
                _readOnly = value
                OwnerEdit?.OnPropertiesChanged()
            End Set
        End Property

        Public Overridable ReadOnly Property EditorTypeName As String
            Get
                Dim n = Me.GetType().Name
                Return If(n.StartsWith("RepositoryItem"), n.Substring("RepositoryItem".Length), n)
            End Get
        End Property

        Public Overridable Sub Assign(item As RepositoryItem)
            If item Is Nothing Then Return
            Name = item.Name : Tag = item.Tag : NullText = item.NullText : _readOnly = item.ReadOnly
            Appearance.Assign(item.Appearance) : AppearanceFocused.Assign(item.AppearanceFocused)
            DisplayFormat.Assign(item.DisplayFormat) : EditFormat.Assign(item.EditFormat)
            BorderStyle = item.BorderStyle : AutoHeight = item.AutoHeight
        End Sub

        Public Function Clone() As Object
            Dim c = CType(Activator.CreateInstance(Me.GetType()), RepositoryItem)
            c.Assign(Me)
            Return c
        End Function

        ''' <summary>Builds the editor control for these settings.</summary>
        Public Overridable Function CreateEditor() As BaseEdit
            Return New TextEdit
        End Function

        Public Overridable Function GetDisplayText(editValue As Object) As String
            Return FormatValue(editValue)
        End Function

        ''' <summary>
        ''' The format argument is ignored, and DisplayFormat is used instead. The DevExpress
        ''' overload formats with the FormatInfo that is passed in.
        ''' </summary>
        Public Overridable Function GetDisplayText(format As FormatInfo, editValue As Object) As String
            Return FormatValue(editValue)
        End Function

        Public Overridable Function FormatValue(value As Object) As String
            If value Is Nothing OrElse value Is DBNull.Value Then Return NullText
            Return DisplayFormat.GetDisplayText(value)
        End Function

        Public Sub BeginUpdate()
        End Sub
        Public Sub EndUpdate()
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Protected Friend Sub RaiseClick(sender As Object)
            RaiseEvent Click(sender, EventArgs.Empty)
        End Sub
    End Class

    Partial Public Class RepositoryItemTextEdit
        Inherits RepositoryItem
        Public Property MaxLength As Integer
        Public Property CharacterCasing As CharacterCasing
        Public Property UseSystemPasswordChar As Boolean
        Public Property PasswordChar As Char
        Public Property NullValuePrompt As String
        Public ReadOnly Property Mask As New Mask.MaskProperties
        Public Overrides Sub Assign(item As RepositoryItem)
            MyBase.Assign(item)
            Dim t = TryCast(item, RepositoryItemTextEdit)
            If t Is Nothing Then Return
            MaxLength = t.MaxLength : CharacterCasing = t.CharacterCasing : Mask.Assign(t.Mask)
        End Sub
        Public Overrides Function CreateEditor() As BaseEdit
            Dim e As New TextEdit
            e.Properties.Assign(Me)
            Return e
        End Function
    End Class

    Partial Public Class RepositoryItemButtonEdit
        Inherits RepositoryItemTextEdit
        Public Sub New()
            Buttons.Add(New EditorButton)
        End Sub
        Public ReadOnly Property Buttons As New EditorButtonCollection
        Public Property TextEditStyle As TextEditStyles
        Public Property ButtonsStyle As BorderStyles
        Public Event ButtonClick As ButtonPressedEventHandler
        Friend Sub RaiseButtonClick(sender As Object, e As ButtonPressedEventArgs)
            RaiseEvent ButtonClick(sender, e)
        End Sub
        Public Overrides Sub Assign(item As RepositoryItem)
            MyBase.Assign(item)
            Dim b = TryCast(item, RepositoryItemButtonEdit)
            If b Is Nothing Then Return
            Buttons.Clear()
            For Each eb In b.Buttons
                Buttons.Add(eb)
            Next
            TextEditStyle = b.TextEditStyle
        End Sub
        Public Overrides Function CreateEditor() As BaseEdit
            Dim e As New ButtonEdit
            e.Properties.Assign(Me)
            Return e
        End Function
    End Class

    Partial Public Class RepositoryItemMemoEdit
        Inherits RepositoryItemTextEdit
        Public Property WordWrap As Boolean = True
        Public Overrides Function CreateEditor() As BaseEdit
            Dim e As New MemoEdit
            e.Properties.Assign(Me)
            Return e
        End Function
    End Class

    Partial Public Class RepositoryItemHyperLinkEdit
        Inherits RepositoryItemButtonEdit
        Public Sub New()
            Buttons.Clear()
        End Sub
        Public Property SingleClick As Boolean
        Public Property Image As Image
        Public Property ImageAlignment As HorzAlignment
        Public Property Caption As String
        Public Event OpenLink As OpenLinkEventHandler
        Friend Sub RaiseOpenLink(sender As Object, e As OpenLinkEventArgs)
            RaiseEvent OpenLink(sender, e)
        End Sub
        Public Overrides Function CreateEditor() As BaseEdit
            Dim e As New HyperLinkEdit
            e.Properties.Assign(Me)
            AddHandler e.OpenLink, Sub(s, a) RaiseEvent OpenLink(s, a)
            Return e
        End Function
    End Class

    Partial Public Class RepositoryItemDateEdit
        Inherits RepositoryItemButtonEdit
        ''' <summary>
        ''' MinValue and MaxValue are never enforced. CreateEditor is inherited from
        ''' RepositoryItemButtonEdit, so it builds a ButtonEdit, not a DateEdit as in DevExpress.
        ''' </summary>
        Public Property MinValue As Date
        Public Property MaxValue As Date
    End Class

    Partial Public Class RepositoryItemComboBox
        Inherits RepositoryItemButtonEdit
        Public Sub New()
            Buttons.Clear()
            Buttons.Add(New EditorButton(ButtonPredefines.Combo))
        End Sub
        Public ReadOnly Property Items As New ComboBoxItemCollection
        Public Overrides Function CreateEditor() As BaseEdit
            Dim e As New ComboBoxEdit
            e.Properties.Assign(Me)
            e.Properties.Items.AddRange(Items.ToArray())
            Return e
        End Function
    End Class

    Partial Public Class RepositoryItemImageComboBox
        Inherits RepositoryItemComboBox
        Public Shadows ReadOnly Property Items As New ImageComboBoxItemCollection
        Public Property SmallImages As Object
        Public Property LargeImages As Object
        Public Property GlyphAlignment As HorzAlignment
        Public Overrides Function FormatValue(value As Object) As String
            Dim it = Items.GetItem(value)
            If it IsNot Nothing Then Return it.Description
            Return MyBase.FormatValue(value)
        End Function
        Public Overrides Sub Assign(item As RepositoryItem)
            MyBase.Assign(item)
            Dim ic = TryCast(item, RepositoryItemImageComboBox)
            If ic Is Nothing Then Return
            Items.Clear()
            For Each i In ic.Items
                Items.Add(i)
            Next
            SmallImages = ic.SmallImages : LargeImages = ic.LargeImages : GlyphAlignment = ic.GlyphAlignment
        End Sub
    End Class

    Partial Public Class RepositoryItemCheckEdit
        Inherits RepositoryItem
        Public Property Caption As String = String.Empty
        Public Property AllowGrayed As Boolean
        Public Property CheckStyle As CheckStyles
        Public Property ValueChecked As Object = True
        Public Property ValueUnchecked As Object = False
        Public Property ValueGrayed As Object
        Public Property PictureChecked As Image
        Public Property PictureUnchecked As Image
        Public Property PictureGrayed As Image
        Public Property GlyphAlignment As HorzAlignment
        Public Overrides Sub Assign(item As RepositoryItem)
            MyBase.Assign(item)
            Dim c = TryCast(item, RepositoryItemCheckEdit)
            If c Is Nothing Then Return
            Caption = c.Caption : AllowGrayed = c.AllowGrayed : CheckStyle = c.CheckStyle
            ValueChecked = c.ValueChecked : ValueUnchecked = c.ValueUnchecked : ValueGrayed = c.ValueGrayed
            PictureChecked = c.PictureChecked : PictureUnchecked = c.PictureUnchecked : PictureGrayed = c.PictureGrayed
        End Sub
        Public Overrides Function CreateEditor() As BaseEdit
            Dim e As New CheckEdit
            e.Properties.Assign(Me)
            Return e
        End Function
        Public Overrides Function FormatValue(value As Object) As String
            If Object.Equals(value, ValueChecked) Then Return "Checked"
            If Object.Equals(value, ValueUnchecked) Then Return "Unchecked"
            Return MyBase.FormatValue(value)
        End Function
    End Class

    Partial Public Class RepositoryItemToggleSwitch
        Inherits RepositoryItemCheckEdit
        ''' <summary>
        ''' These settings are kept but never shown. ToggleSwitch here is a CheckEdit with a plain
        ''' check box whose Properties is a RepositoryItemCheckEdit. The DevExpress switch draws
        ''' on/off text and exposes RepositoryItemToggleSwitch.
        ''' </summary>
        Public Property OnText As String = "On"
        Public Property OffText As String = "Off"
        Public Property ShowText As Boolean = True
        Public Overrides Function CreateEditor() As BaseEdit
            Dim e As New ToggleSwitch
            e.Properties.Assign(Me)
            Return e
        End Function
    End Class

    Partial Public Class RepositoryItemRadioGroup
        Inherits RepositoryItem
        Public Sub New()
            Items.Owner = Me
        End Sub
        Public ReadOnly Property Items As New RadioGroupItemCollection
        Public Property Columns As Integer
        Public Property GlyphAlignment As HorzAlignment
        Public Overrides Sub Assign(item As RepositoryItem)
            MyBase.Assign(item)
            Dim r = TryCast(item, RepositoryItemRadioGroup)
            If r Is Nothing Then Return
            Items.Clear()
            For Each i In r.Items
                Items.Add(i)
            Next
            Columns = r.Columns
        End Sub
        Public Overrides Function CreateEditor() As BaseEdit
            Dim e As New RadioGroup
            e.Properties.Assign(Me)
            Return e
        End Function
        Public Overrides Function FormatValue(value As Object) As String
            Dim i = Items.GetItemIndexByValue(value)
            Return If(i >= 0, Items(i).Description, MyBase.FormatValue(value))
        End Function
    End Class

    Partial Public Class RepositoryItemProgressBar
        Inherits RepositoryItem
        Public Property Minimum As Integer
        Public Property Maximum As Integer = 100
        Public Property [Step] As Integer = 10
        Public Property ShowTitle As Boolean
        Public Property PercentView As Boolean = True
        Public Property ProgressKind As ProgressKind
        Public Property ProgressViewStyle As ProgressViewStyle
        Public Property StartColor As Color
        Public Property EndColor As Color
        Public Property LookAndFeelStyle As Integer
        Public Overrides Sub Assign(item As RepositoryItem)
            MyBase.Assign(item)
            Dim p = TryCast(item, RepositoryItemProgressBar)
            If p Is Nothing Then Return
            Minimum = p.Minimum : Maximum = p.Maximum : ShowTitle = p.ShowTitle : PercentView = p.PercentView
            ProgressKind = p.ProgressKind : ProgressViewStyle = p.ProgressViewStyle : StartColor = p.StartColor : EndColor = p.EndColor
        End Sub
        Public Overrides Function CreateEditor() As BaseEdit
            Dim e As New ProgressBarControl
            e.Properties.Assign(Me)
            Return e
        End Function
    End Class

    Partial Public Class RepositoryItemPictureEdit
        Inherits RepositoryItem
        Public Property SizeMode As PictureSizeMode
        Public ReadOnly Property Buttons As New EditorButtonCollection
        ''' <summary>An image from an Image value or image bytes.</summary>
        Public Shared Function ToImage(value As Object) As Image
            If TypeOf value Is Image Then Return CType(value, Image)
            Dim bytes = TryCast(value, Byte())
            If bytes IsNot Nothing AndAlso bytes.Length > 0 Then
                Try
                    Return Image.FromStream(New IO.MemoryStream(bytes))
                Catch ex As Exception
                    Return Nothing
                End Try
            End If
            Return Nothing
        End Function
        Public Overrides Function CreateEditor() As BaseEdit
            Dim e As New PictureEdit
            e.Properties.Assign(Me)
            Return e
        End Function
        Public Overrides Function FormatValue(value As Object) As String
            Return If(value Is Nothing, NullText, String.Empty)
        End Function
    End Class

    ''' <summary>Lookup settings: the rows (DataSource), which member is shown and which is the value.</summary>
    Partial Public Class RepositoryItemLookUpEditBase
        Inherits RepositoryItemButtonEdit
        Public Sub New()
            Buttons.Clear()
            Buttons.Add(New EditorButton(ButtonPredefines.Combo))
        End Sub
        Public Property DataSource As Object
        Public Property DisplayMember As String = String.Empty
        Public Property ValueMember As String = String.Empty
        Public Property PopupFormSize As Size

        Public Function GetRows() As IEnumerable
            Dim ds = DataSource
            If TypeOf ds Is DataTable Then Return CType(ds, DataTable).Rows
            If TypeOf ds Is DataView Then Return CType(ds, DataView)
            If TypeOf ds Is BindingSource Then Return CType(ds, BindingSource)
            Return TryCast(ds, IEnumerable)
        End Function

        ''' <summary>The value of a member (property or column) of a row; the row itself for an empty member.</summary>
        Public Function GetMemberValue(row As Object, member As String) As Object
            If row Is Nothing Then Return Nothing
            If String.IsNullOrEmpty(member) Then Return row
            If TypeOf row Is DataRowView Then row = CType(row, DataRowView).Row
            If TypeOf row Is DataRow Then
                Dim dr = CType(row, DataRow)
                Return If(dr.Table.Columns.Contains(member), dr(member), Nothing)
            End If
            Dim p = TypeDescriptor.GetProperties(row).Find(member, True)
            Return If(p Is Nothing, Nothing, p.GetValue(row))
        End Function

        Public Function GetRowByKeyValue(keyValue As Object) As Object
            Dim rows = GetRows()
            If rows Is Nothing OrElse keyValue Is Nothing Then Return Nothing
            For Each r In rows
                Dim v = GetMemberValue(r, ValueMember)
                If Object.Equals(v, keyValue) OrElse Convert.ToString(v) = Convert.ToString(keyValue) Then Return r
            Next
            Return Nothing
        End Function

        Public Function GetDisplayValueByKeyValue(keyValue As Object) As Object
            Dim r = GetRowByKeyValue(keyValue)
            Return If(r Is Nothing, keyValue, GetMemberValue(r, DisplayMember))
        End Function

        Public Overrides Function FormatValue(value As Object) As String
            If value Is Nothing OrElse value Is DBNull.Value Then Return NullText
            Return Convert.ToString(GetDisplayValueByKeyValue(value))
        End Function

        Public Overrides Sub Assign(item As RepositoryItem)
            MyBase.Assign(item)
            Dim l = TryCast(item, RepositoryItemLookUpEditBase)
            If l Is Nothing Then Return
            DataSource = l.DataSource : DisplayMember = l.DisplayMember : ValueMember = l.ValueMember : PopupFormSize = l.PopupFormSize
        End Sub
    End Class

    Partial Public Class RepositoryItemLookUpEdit
        Inherits RepositoryItemLookUpEditBase
        Public ReadOnly Property Columns As New LookUpColumnInfoCollection
        Public Overrides Function CreateEditor() As BaseEdit
            Dim e As New LookUpEdit
            e.Properties.Assign(Me)
            Return e
        End Function
    End Class

    Partial Public Class RepositoryItemGridLookUpEditBase
        Inherits RepositoryItemLookUpEditBase
    End Class

    Partial Public Class RepositoryItemSearchLookUpEdit
        Inherits RepositoryItemGridLookUpEditBase
        Public Property View As XtraGrid.Views.Grid.GridView = New XtraGrid.Views.Grid.GridView
        Public Overrides Function CreateEditor() As BaseEdit
            Dim e As New SearchLookUpEdit
            e.Properties.Assign(Me)
            Return e
        End Function
    End Class

    Partial Public Class RepositoryItemCollection
        Inherits System.Collections.ObjectModel.Collection(Of RepositoryItem)
        Public Sub AddRange(items As RepositoryItem())
            For Each i In items
                Add(i)
            Next
        End Sub
        Public Overloads Function Add(editorName As String) As RepositoryItem
            Dim t = GetType(RepositoryItem).Assembly.GetTypes().FirstOrDefault(Function(x) x.Name = "RepositoryItem" & editorName)
            Dim item = If(t Is Nothing, New RepositoryItemTextEdit, CType(Activator.CreateInstance(t), RepositoryItem))
            Add(item)
            Return item
        End Function
        Public Overloads Function Contains(name As String) As Boolean
            Return Me.Any(Function(i) i.Name = name)
        End Function
        Default Public Overloads ReadOnly Property Item(name As String) As RepositoryItem
            Get
                Return Me.FirstOrDefault(Function(i) i.Name = name)
            End Get
        End Property
    End Class

End Namespace

Namespace DevExpress.Utils
    ''' <summary>How a value is shown as text: FormatType plus a .NET format string.</summary>
    Partial Public Class FormatInfo
        Public Property FormatType As FormatType
        Public Property FormatString As String = String.Empty
        Public Property Format As IFormatProvider

        Public Sub Assign(source As FormatInfo)
            If source Is Nothing Then Return
            FormatType = source.FormatType : FormatString = source.FormatString : Format = source.Format
        End Sub

        Public Function GetDisplayText(value As Object) As String
            If value Is Nothing OrElse value Is DBNull.Value Then Return String.Empty
            If FormatType <> FormatType.None AndAlso Not String.IsNullOrEmpty(FormatString) AndAlso TypeOf value Is IFormattable Then
                Try
                    If FormatString.Contains("{0") Then Return String.Format(FormatString, value)
                    Return CType(value, IFormattable).ToString(FormatString, Format)
                Catch ex As FormatException
                End Try
            End If
            Return Convert.ToString(value)
        End Function

    End Class
End Namespace

Namespace DevExpress.XtraEditors.Drawing
    Partial Public Class EditorButtonObjectInfoArgs
        Public Sub New(button As Controls.EditorButton, backAppearance As AppearanceObject)
            Me.Button = button
            Me.BackAppearance = backAppearance
        End Sub
        Public ReadOnly Property Button As Controls.EditorButton
        Public ReadOnly Property BackAppearance As AppearanceObject
        Public Property Bounds As Rectangle
    End Class

    Partial Public Class BaseEditPainter
    End Class

    Partial Public Class TextEditPainter
        Inherits BaseEditPainter
    End Class

    Partial Public Class ButtonEditPainter
        Inherits TextEditPainter
    End Class
End Namespace

Namespace DevExpress.XtraEditors.ViewInfo
    Partial Public Class BaseEditViewInfo
        Public Sub New(item As Repository.RepositoryItem)
            Me.Item = item
        End Sub
        Public ReadOnly Property Item As Repository.RepositoryItem
        Public Property Bounds As Rectangle
        Public Property ErrorIconText As String
        Public Property FillBackground As Boolean

        ''' <summary>Lays out the editor's parts for drawing (the stand-in draws with the control's own layout).</summary>
        Public Sub CalcViewInfo(g As Graphics)
        End Sub
        Public Property ShowErrorIcon As Boolean
        Public Property ErrorIcon As Image
        Public Property EditValue As Object
        Public Property DisplayText As String
    End Class

    Partial Public Class TextEditViewInfo
        Inherits BaseEditViewInfo
        Public Sub New(item As Repository.RepositoryItem)
            MyBase.New(item)
        End Sub
    End Class

    Partial Public Class ButtonEditViewInfo
        Inherits TextEditViewInfo
        Public Sub New(item As Repository.RepositoryItem)
            MyBase.New(item)
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraEditors.Registrator
    Public Enum EditImageIndexes
        TextEdit = 0
        ButtonEdit = 1
        CheckEdit = 2
    End Enum

    ''' <summary>Registration of a custom editor: its name, editor type, repository item type, view info and painter.</summary>
    Partial Public Class EditorClassInfo
        Public Sub New(name As String, editorType As Type, repositoryType As Type, viewInfoType As Type, painter As Object, designTimeVisible As Boolean)
            Me.Name = name : Me.EditorType = editorType : Me.RepositoryType = repositoryType : Me.ViewInfoType = viewInfoType
            Me.Painter = painter : Me.DesignTimeVisible = designTimeVisible
        End Sub
        Public Sub New(name As String, editorType As Type, repositoryType As Type, viewInfoType As Type, painter As Object, designTimeVisible As Boolean, image As Object)
            Me.New(name, editorType, repositoryType, viewInfoType, painter, designTimeVisible)
        End Sub
        Public Sub New(name As String, editorType As Type, repositoryType As Type, viewInfoType As Type, painter As Object, designTimeVisible As Boolean, imageIndex As EditImageIndexes)
            Me.New(name, editorType, repositoryType, viewInfoType, painter, designTimeVisible)
        End Sub
        Public ReadOnly Property Name As String
        Public ReadOnly Property EditorType As Type
        Public ReadOnly Property RepositoryType As Type
        Public ReadOnly Property ViewInfoType As Type
        Public ReadOnly Property Painter As Object
        Public ReadOnly Property DesignTimeVisible As Boolean
    End Class

    Partial Public Class EditorClassInfoCollection
        Inherits List(Of EditorClassInfo)
        Default Public Overloads ReadOnly Property Item(name As String) As EditorClassInfo
            Get
                Return Me.FirstOrDefault(Function(i) i.Name = name)
            End Get
        End Property
        Public Overloads Function Contains(name As String) As Boolean
            Return Me.Any(Function(i) i.Name = name)
        End Function
    End Class

    Partial Public Class EditorRegistrationInfo
        Public Shared ReadOnly Property [Default] As New EditorRegistrationInfo
        Public ReadOnly Property Editors As New EditorClassInfoCollection
    End Class

    ''' <summary>Marks a repository item class as a user-defined one.</summary>
    <AttributeUsage(AttributeTargets.Class)>
    Partial Public Class UserRepositoryItem
        Inherits Attribute
        Public Sub New(registerMethodName As String)
            Me.RegisterMethodName = registerMethodName
        End Sub
        Public ReadOnly Property RegisterMethodName As String
    End Class
End Namespace

Namespace DevExpress.XtraEditors.DXErrorProvider
    Public Enum ErrorType
        None = 0
        [Default] = 1
        Warning = 3
        Critical = 4
    End Enum

    ''' <summary>Shows error icons beside controls; with a DataSource, the bound object's IDataErrorInfo supplies them.</summary>
    Partial Public Class DXErrorProvider
        Inherits Component
        Private ReadOnly _provider As New ErrorProvider With {.BlinkStyle = ErrorBlinkStyle.NeverBlink}
        Private ReadOnly _errors As New Dictionary(Of Control, String)

        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub

        Public Property ContainerControl As ContainerControl

        Public Property DataSource As Object
            Get
                Return _provider.DataSource
            End Get
            Set(value As Object)
                _provider.DataSource = value
            End Set
        End Property

        Public Sub SetError(ctrl As Control, errorText As String)
            SetError(ctrl, errorText, ErrorType.Default)
        End Sub

        ''' <summary>
        ''' The ErrorType argument is ignored. Every error shows the standard WinForms error icon,
        ''' while DevExpress picks a different icon for Warning and Critical.
        ''' </summary>
        Public Sub SetError(ctrl As Control, errorText As String, type As ErrorType)
            If ctrl Is Nothing Then Return
            _errors(ctrl) = errorText
            _provider.SetError(ctrl, errorText)
        End Sub

        Public Function GetError(ctrl As Control) As String
            Return _provider.GetError(ctrl)
        End Function

        Public Shared Function GetErrorIconInternal(type As ErrorType) As Image
            ' The system error icon is returned for every ErrorType. DevExpress returns an icon
            ' that matches the type.
            Return SystemIcons.Error.ToBitmap()
        End Function

    End Class
End Namespace

Namespace DevExpress.XtraEditors.Popup
    ''' <summary>The window a lookup editor shows its rows in.</summary>
    Partial Public Class PopupSearchLookUpEditForm
        Inherits Form
    End Class
End Namespace
