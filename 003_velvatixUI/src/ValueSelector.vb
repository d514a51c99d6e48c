' A modal picker form that shows a list in a grid and hands back what the user picked. SelectValue
' and SelectID are the entry points: each filters the list, builds the form, seeds oldValue and
' the short command, shows the form modally, and returns Code or ReturnID on OK, or oldValue
' otherwise. Load binds the list and restores window position and grid layout, and FormClosing
' saves both. Load and FormClosing use the same key from GetMyLayoutCode, so anything that changes
' that key also orphans saved layouts. Buttons, double-click and keys all funnel into RouteCommand
' with a command name.
Imports System.Windows.Forms
Imports velvatix.Helper
Imports velvatix.BO
Imports velvatix.BO.LA
Imports velvatix.UI.Extensions


Public Class ValueSelector

    '' InfoList mechanism
    'Property
    Protected _list As Object
    'Result
    Public _sourceCode As String = String.Empty
    Public oldValue As String = String.Empty ' for recall old value while user does not select anything

    Public _partName As String = String.Empty
    ''' <summary>
    ''' Code and ReturnID are what SelectValue and SelectID return on OK; CreateNewDialog_Closing
    ''' fills both from a newly created object.
    ''' </summary>
    Public Code As String = String.Empty
    Public LookUp As String = String.Empty
    Public Description As String = String.Empty
    Public ReturnID As String = String.Empty
    Public RetIndex As Integer = 0
    Public RetObj As Object = Nothing

    Public _invalidateSub As Invalidate = Nothing

    Private _resetLayout As Boolean

    ''' <summary>
    ''' When non-empty, overrides every other source of the layout key in GetMyLayoutCode.
    ''' </summary>
    Protected _layoutCode As String = String.Empty

    Public _noPartcommand As Boolean = False
    Private _infoListShortCommand As String = String.Empty

    Private _commandParam As String = String.Empty

    ''' <summary>
    ''' When set, Load places it in the grid's find box so the list opens pre-searched.
    ''' </summary>
    Protected filterCode As String = String.Empty
    ''' <summary>
    ''' Select Value in List either String or numeric
    ''' </summary>
    ''' <param name="infoList">List objects</param>
    ''' <param name="prompt">title text</param>
    ''' <param name="pStartingValue">Starting Value</param>
    ''' <param name="filters">Filter in List</param>
    ''' <param name="ShortCommand">Param for  work around</param>
    Public Shared Function SelectValue(ByVal infoList As IEnumerable, _
                               Optional ByVal prompt As String = "", _
                               Optional ByVal pStartingValue As String = "", _
                               Optional ByVal filters As Dictionary(Of String, String) = Nothing, _
                               Optional ByVal ShortCommand As String = "") As String
        If infoList Is Nothing Then Return String.Empty
        ' The short command is derived from the list as passed in, before filtering, so a
        ' caller-supplied value always wins over detection.
        If String.IsNullOrEmpty(ShortCommand) Then ShortCommand = DetectPartCommand(infoList)
        '
        infoList = BO.LinkSources.FilterInfoList(infoList, filters)

        Dim selector As New ValueSelector
        selector._list = infoList
        selector.Text = prompt
        selector.oldValue = pStartingValue
        selector.InfoListShortCommand = ShortCommand

        Using selector
            ' Starts as the starting value, so any non-OK close, such as Cancel, Escape or the
            ' window X, hands the caller back exactly what it passed in.
            Dim result As String = selector.oldValue
            If (selector.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                result = selector.Code

            Else : result = selector.oldValue
            End If

            Return result
        End Using
    End Function
    ''' <summary>
    ''' Select ID in List
    ''' </summary>
    ''' <param name="InfoList">List of object</param>
    ''' <param name="filters">Filters for List</param>
    Public Shared Function SelectID(ByVal InfoList As System.Collections.IEnumerable, _
                                       Optional ByVal prompt As String = "", _
                                       Optional ByVal pStartValue As String = "", _
                                       Optional ByVal filters As Dictionary(Of String, String) = Nothing) As String
        If InfoList Is Nothing Then Return String.Empty
        '
        Dim ShortCommand As String = DetectPartCommand(InfoList)
        '
        '
        InfoList = BO.LinkSources.FilterInfoList(InfoList, filters)

        'check if we have some special inicial values (other than ID = "")
        Dim defCode As String = If(filters Is Nothing, pStartValue, String.Empty)
        '
        Dim selector As New ValueSelector
        selector._list = InfoList
        selector.Text = prompt
        selector.filterCode = defCode
        selector.oldValue = pStartValue
        selector.InfoListShortCommand = ShortCommand
        Using selector

            Dim result As String = selector.oldValue
            If (selector.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                result = selector.ReturnID

            Else : result = selector.oldValue
            End If

            Return result
        End Using
    End Function
    Friend Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub ValueSelector_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' save position
        If (Me.WindowState = FormWindowState.Normal) Then
            ' Position is stored only for a normal window, so a maximized or minimized state never
            ' overwrites the last normal bounds.
            FormTerritory.SaveMyTerritory(Me, GetMyLayoutCode)
        End If
        ' save layout
        If Not _resetLayout Then
            ' Skipped when _resetLayout is true, so the saved layout is left as it was.
            GridView1.SaveLayout(GetMyLayoutCode)
        End If
        ' release refs to help GC
        _list = Nothing
        _invalidateSub = Nothing
    End Sub

    Private Sub SelectorGrid_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' With no list nothing is bound or restored, and the form opens bare.
        If _list Is Nothing Then Exit Sub
        FormTerritory.RestoreMyTerritory(Me, GetMyLayoutCode)
        '
        Localization.LocalizeUI(ConfirmPanel, "")

        GridEX1.DataSource = _list
        Localization.LocalizeUI(GridEX1, "")

        ' icons on buttons
        DecorateIcons()

        Try
            '' layout
            Try

                ' If no stored layout can be restored, columns are arranged from the server column
                ' set instead; either way DecorateMeWithLayout then applies that set.
                GridView1.RestoreLayout(GetMyLayoutCode)
            Catch ex As Exception
                GridView1.ArrangeMyColumnsWithLayout(GetMyColumnSet)
            End Try
            GridView1.DecorateMeWithLayout(GetMyColumnSet)

            '' Extensions
            GridView1.Decorate_As_InfoSelector()
            '
            If Not String.IsNullOrEmpty(filterCode) Then
                GridView1.FindFilterText = filterCode
            End If
        Catch ex As Exception
            ' Any failure after binding is reported to the user rather than thrown, and the form
            ' still opens.
            MsgBox.Confirm("There are problem when open Value Selector.{0} Details error: {0}{1}", vbCrLf, ex.Message)
        End Try
    End Sub
    Private Sub ValueSelector_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        ' set to start finding when form is shown
        GridView1.StartFinding()
    End Sub
    Private Sub DecorateIcons()
        Me.btnOK.Image = Localization.ResImg_DX_Gray("actions/apply", 16)
        Me.btnCancel.Image = Localization.ResImg_DX_Gray("actions/cancel", 16)
        Me.btnRefresh.Image = Localization.ResImg_DX_Gray("actions/refresh", 16)
        Me.Icon = velvatix.Helper.SatResourceProxy.ResIco("Lanletec")
    End Sub


    ''' <summary>
    ''' Picks the key in this order: _layoutCode, _sourceCode, DataTable name, then the first
    ''' element's category for LOOKUPInfo or NCInfo, or its type name for any other element. The
    ''' loop returns on the first element, so only an empty list reaches the class-schema name of
    ''' the list type.
    ''' </summary>
    Public Function GetMyLayoutCode() As String
        ' override with specific code for column settings         

        'Me._list is IEnumerable
        If Not String.IsNullOrEmpty(_layoutCode) Then Return _layoutCode
        '
        If Not String.IsNullOrEmpty(_sourceCode) Then
            Return _sourceCode
        Else
            '' 1) if _list is datatable
            If _list IsNot Nothing AndAlso TypeOf (_list) Is DataTable Then
                Return CType(_list, DataTable).TableName

            ElseIf _list IsNot Nothing Then
                '' 2) if _list is list of objects
                '' then take the first element to analysis 
                '
                For Each e As Object In _list
                    If TypeOf e Is LOOKUPInfo Then
                        Return CType(e, LOOKUPInfo).LookupCategory
                    ElseIf TypeOf e Is NCInfo Then
                        Return CType(e, NCInfo).Category
                    Else : Return e.GetType.ToString
                    End If
                Next
            End If

            Return _list.GetType.ToClassSchemaName
        End If

    End Function

    ''' <summary>
    ''' Returns Nothing when the repository has no entry for the layout key or when decoding fails,
    ''' because errors are swallowed; otherwise the columns come back sorted by Position, e.g.
    ''' positions 3,1,2 become 1,2,3.
    ''' </summary>
    Protected Overridable Function GetMyColumnSet() As GridExCol()
        '
        Dim myColumnSet As GridExCol() = Nothing
        Dim colRepos As New BO.ColumnSetRepository
        If colRepos.DataExists(Me.GetMyLayoutCode) Then
            Try
                Dim base64Str As String = colRepos.GetColumnSetFromServer(Me.GetMyLayoutCode)
                Dim myColumnSetToTal As List(Of GridExCol) = base64Str.Base64DeSerializer
                If myColumnSetToTal IsNot Nothing Then
                    myColumnSet = myColumnSetToTal.OrderBy(Function(col) col.Position).ToArray
                End If

            Catch ex As Exception
            End Try
        End If
        '
        Return myColumnSet
    End Function

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.RouteCommand("Select")

    End Sub

    Private Sub GridEx1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles GridEX1.DoubleClick
        Me.RouteCommand("Select")

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.RouteCommand("Exit")

    End Sub
    Private Sub Refresh_Click(sender As Object, e As System.EventArgs) Handles btnRefresh.Click
        Me.RouteCommand("Refresh")
    End Sub

    Private Sub GridEX1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles GridEX1.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter, Keys.F7
                ' Negative row handles are not data rows, so Enter or F7 on a group row or an
                ' empty grid does not select.
                If GridView1.FocusedRowHandle >= 0 AndAlso GridView1.GetFocusedRow() IsNot Nothing Then
                    Me.RouteCommand("Select")
                End If
            Case Keys.Escape
                Me.RouteCommand("Exit")
            Case Keys.F5
                ' reset filter and focus
                GridView1.FindFilterText = String.Empty
                GridView1.StartFinding()
            Case Keys.F1

                Dim col As DevExpress.XtraGrid.Columns.GridColumn = GridView1.FocusedColumn
                If Not col Is Nothing Then
                    Dim Fld As String = col.FieldName
                    ' The fallback is written back into _partName, so later F1 presses keep the
                    ' _sourceCode prefix.
                    If String.IsNullOrEmpty(_partName) Then _partName = _sourceCode

                    If String.IsNullOrEmpty(_partName) Then
                        OnlineHelp.ShowTopic(Fld)
                    Else
                        ' The topic is the part and field joined by a dot, e.g. part "Customer"
                        ' and field "Name" give "Customer.Name".
                        OnlineHelp.ShowTopic(String.Format("{0}.{1}", _partName, Fld))
                    End If
                End If
        End Select
    End Sub
    Private Sub Form_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.Escape
                Me.RouteCommand("Exit")
            Case Keys.F5
                Me.RouteCommand("NoFilter")
            ' Navigation keys pressed outside the grid move focus into it so the keystroke scrolls
            ' the list.
            Case Keys.Up, Keys.Down, Keys.PageUp, Keys.PageDown, Keys.Home
                GridEX1.Focus()
        End Select
    End Sub


    Public Property InfoListShortCommand() As String
        Get
            Return Me._infoListShortCommand
        End Get
        Set(ByVal value As String)
            ' An empty or null value marks the list as having no part command; a later non-empty
            ' value does not clear _noPartcommand.
            If String.IsNullOrEmpty(value) Then
                Me._infoListShortCommand = String.Empty
                _noPartcommand = True
            Else
                Me._infoListShortCommand = value
            End If

        End Set
    End Property

    Private Sub GridView1_PopupMenuShowing(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.PopupMenuShowingEventArgs) Handles GridView1.PopupMenuShowing
        GridExtentions.GridView_PopupMenuShowing(sender, e)
    End Sub
    Private Sub btnCreate_Click(sender As Object, e As EventArgs)
        If Not _list Is Nothing Then
            ' Only the first element is inspected; an element that is neither LOOKUPInfo nor
            ' NCInfo leaves _commandParam unchanged, and an empty list leaves it as it was.
            For Each e1 As Object In _list
                If TypeOf e1 Is LOOKUPInfo Then
                    _commandParam = CType(e1, LOOKUPInfo).LookupCategory
                ElseIf TypeOf e1 Is NCInfo Then
                    _commandParam = CType(e1, NCInfo).Category
                End If
                Exit For
            Next
        End If
        Me.RouteCommand("Create")
    End Sub
    
    Private Sub CreateNewDialog_Closing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
        '
        Try
            ' Runs when the create dialog closes; if it produced an object, that object becomes
            ' the selection.
            If Not sender Is Nothing AndAlso TypeOf sender Is UCBaseHostingForm Then
                Dim InputForm As UCBaseHostingForm = CType(sender, velvatix.UI.UCBaseHostingForm)
                Dim newObj As Object = InputForm._retObject
                If Not newObj Is Nothing Then
                    Me.RetObj = newObj
                    ' ReturnID is the object's string form, and Code is cut from it by
                    ' TakeCodeFromID, so SelectValue and SelectID both get a value from the new
                    ' object.
                    Me.ReturnID = newObj.ToString
                    Me.Code = (Me.ReturnID).TakeCodeFromID
                    ' Setting DialogResult on this modal form closes it as OK, so the caller's
                    ' ShowDialog returns immediately with the new object selected. Exceptions here
                    ' are swallowed and leave the selector open.
                    Me.DialogResult = DialogResult.OK
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Detect short command of LookupGrid object for collection of objects
    ''' </summary>
    Protected Shared Function DetectPartCommand(ByVal infolist As Object) As String
        If infolist Is Nothing Then Return String.Empty
        ' The lookup uses the full runtime type name of the collection object, not of its
        ' elements, so two lists of the same items in different collection types can map to
        ' different commands.
        Dim sName As String = infolist.GetType.ToString
        Return UCPartFactory.Info2Cmd(sName)
    End Function
    

End Class
