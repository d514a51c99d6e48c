' A display-only DevExpress grid control that binds any list, trims and orders its columns, saves
' and restores its layout as XML, and turns row focus, selection and double-click into URL-style
' commands run by the enclosing UCBase. The list given to the constructor is bound on Load through
' LoadItems, which removes hidden columns before showing the default ones in list order, while
' UpdateItems rebinds without reapplying those column rules. SaveSettings and RestoreSettings
' share one XML shape, and the file methods wrap them with a name built from the parent's id and
' this control's id. Each command handler does nothing while its command string is blank, the grid
' is empty or no UCBase parent is found.
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports velvatix.Helper
Imports velvatix.UI.Extensions
Imports System.Xml.Linq

Namespace Controls
Public Class velvatixGridView : Inherits DevExpress.XtraEditors.XtraUserControl : Implements IpbsControl


    ''' <summary>
    ''' Forms the suffix of GetIdValue, so two grids under the same parent need different ids or
    ''' their layout files get the same name.
    ''' </summary>
    Private _ctrId As String = String.Empty
    Public Function GetIdValue() As String Implements IpbsControl.GetIdValue
        Return "velvatixGridView_" & _ctrId
    End Function

    Private _items As IEnumerable
    ''' <summary>
    ''' Field names to remove from the grid and field names to show in a given order; Nothing or an
    ''' empty list skips that step.
    ''' </summary>
    Public _defaultColumns, _hiddenColumns As List(Of String)
    
    ''' <summary>
    ''' Focused row handle captured by SaveState and written back by LoadState; it stays -1 until
    ''' SaveState first runs.
    ''' </summary>
    Private _focusedRowHandle As Int32 = -1

    ''' <summary>
    ''' Command templates whose placeholders are filled from row values before the parent runs them.
    ''' </summary>
    Friend _selectCommand As String = String.Empty
    Friend _selectionChangedCommand As String = String.Empty
    Friend _doubleClickCommand As String = String.Empty

    ''' <summary>
    ''' The list is only stored here; nothing is bound until the Load event calls LoadItems.
    ''' </summary>
    Public Sub New(thelist As IEnumerable, ctrId As String, defaultColumns As List(Of String), hiddenCols As List(Of String))
        _items = thelist
        _ctrId = ctrId
        _defaultColumns = defaultColumns
        _hiddenColumns = hiddenCols
        InitializeComponent()
    End Sub

    Private Sub velvatixNavigator_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Editing, adding and deleting rows are turned off, so the grid only displays data.
        SuspendLayout()
        GridView1.OptionsBehavior.AllowAddRows = DevExpress.Utils.DefaultBoolean.False
        GridView1.OptionsBehavior.AllowDeleteRows = DevExpress.Utils.DefaultBoolean.False
        GridView1.OptionsBehavior.Editable = False
        GridView1.OptionsView.ShowIndicator = False
        LoadItems(_items)
        GridView1.OptionsView.ShowHorizontalLines = DevExpress.Utils.DefaultBoolean.True
        ' Runs after LoadItems so the columns it generated exist when captions are translated.
        GridView1.Translate()
        ResumeLayout()
    End Sub
    Public Sub LoadItems(thelist As IEnumerable)
        _items = thelist
        ' Columns are generated only while the view has none, so the first binding builds them
        ' from the list and later bindings keep the existing columns, including any restored
        ' layout.
        GridView1.OptionsBehavior.AutoPopulateColumns = (GridView1.Columns.Count = 0)
        GridControl1.DataSource = _items
        ' Hidden columns are removed first, so ShowDefaultColumns never iterates them.
        HideColumns()
        ShowDefaultColumns()

    End Sub
    Public Sub UpdateItems(thelist As IEnumerable)
        _items = thelist
        GridView1.BeginUpdate()
        ' Clearing DataSource first forces a full rebind even when the same list instance is
        ' passed; BeginUpdate and EndUpdate keep the grid from repainting between the steps.
        GridControl1.DataSource = Nothing
        GridView1.OptionsBehavior.AutoPopulateColumns = (GridView1.Columns.Count = 0)
        GridControl1.DataSource = _items
        GridView1.EndUpdate()
    End Sub
    ''' <summary>
    ''' Returns the focused row only when it is of type T; no focused row or a row of another type
    ''' gives EmptyValue.
    ''' </summary>
    Public Function GetCurrentData(Of T)(Optional ByVal EmptyValue As T = Nothing) As T

        Dim obj = GridView1.GetFocusedRow()
        If obj IsNot Nothing AndAlso TypeOf obj Is T Then
            Return CType(obj, T)
        End If
        Return EmptyValue

    End Function
    Private Sub GridView1_PopupMenuShowing(sender As Object, e As PopupMenuShowingEventArgs) Handles GridView1.PopupMenuShowing

        GridExtentions.GridView_PopupMenuShowing(sender, e)

    End Sub
    Private Sub HideColumns()
        ' Matching columns are collected first and removed afterwards, because removing them
        ' inside the For Each would change the collection while it is being enumerated.
        Dim lst As New List(Of GridColumn)
        If _hiddenColumns IsNot Nothing AndAlso _hiddenColumns.Count > 0 Then
            For Each gc As GridColumn In GridView1.Columns
                If _hiddenColumns.Contains(gc.FieldName) Then
                    lst.Add(gc)
                End If
            Next
        End If

        For Each gc2 As GridColumn In lst
            GridView1.Columns.Remove(gc2)
        Next
    End Sub
    Private Sub ShowDefaultColumns()
        If _defaultColumns IsNot Nothing AndAlso _defaultColumns.Count > 0 Then
            For Each gc As GridColumn In GridView1.Columns
                If _defaultColumns.Contains(gc.FieldName) Then
                    gc.Visible = True
                    ' The column's position in the list becomes its visible position: with
                    ' defaults {"Name","Date"}, Name goes first, Date second and every other
                    ' column is hidden. Matching is by exact, case-sensitive field name.
                    gc.VisibleIndex = _defaultColumns.IndexOf(gc.FieldName)
                Else
                    gc.Visible = False
                End If
            Next
        End If


    End Sub

    Public Sub Translate() Implements IpbsControl.Translate
        GridView1.Translate()
    End Sub
    Public Sub SaveLayoutToFile()
        Try

            Dim x1 = SaveSettings()
            ' Only a grid inside a UCBase gets a file; elsewhere the settings are built and
            ' discarded.
            Dim f = GetParent(Of UCBase)()
            If (f IsNot Nothing) Then
                ' Save and restore must build this name the same way. Without a parent UCBase
                ' nothing is written. With parent id "Orders" and ctrId "Main" the name is
                ' "formlist_Orders_velvatixGridView_Main".
                Dim layoutname = String.Format("formlist_{0}_{1}", f.GetIdValue(), GetIdValue())
                ' The file is overwritten each time; any exception, such as a missing folder,
                ' leaves the old file and is not reported.
                My.Computer.FileSystem.WriteAllText(My.Computer.FileSystem.CombinePath(FileRepository.GetLayOutFolder(), layoutname), x1.ToString, False)
            End If

        Catch ex As Exception
        End Try
    End Sub

    Public Sub RestoreFromFile()
        Try
            Dim f = GetParent(Of UCBase)()
            If (f IsNot Nothing) Then
                Dim x1 As XElement
                ' The name must match the one built in SaveLayoutToFile. A missing file or
                ' unparsable XML throws, which is caught, so the current layout stays.
                Dim layoutname = String.Format("formlist_{0}_{1}", f.GetIdValue(), GetIdValue())
                Dim xValue As String = My.Computer.FileSystem.ReadAllText(My.Computer.FileSystem.CombinePath(FileRepository.GetLayOutFolder(), layoutname))
                x1 = XElement.Parse(xValue)
                RestoreSettings(x1)
            End If

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' This produces a velvatixControl root with BorderStyle, gl (grid layout) and ce (custom
    ''' editors) children. RestoreSettings reads the same names.
    ''' </summary>
    Public Function SaveSettings() As XElement Implements IpbsControl.SaveSettings
        Dim xce = GridView1.SaveCustomEditorsToString()
        Dim xgl = GridView1.SaveLayoutToString()
        Dim root = New XElement(XName.Get("velvatixControl", ""))
        ' The panel border style is stored as its integer value.
        root.Add(New XElement(XName.Get("BorderStyle", ""), CInt(PanelControl1.BorderStyle)))
        root.Add(New XElement(XName.Get("gl", ""), xgl))
        root.Add(New XElement(XName.Get("ce", ""), xce))
        Return root
    End Function

    Public Sub RestoreSettings(xele As XElement) Implements IpbsControl.RestoreSettings
        Try
            ' A missing BorderStyle element yields Nothing, which Nz turns into 0.
            PanelControl1.BorderStyle = StrUtilities.Nz(xele.Descendants(XName.Get("BorderStyle", "")).Value, 0).ToInteger
            Dim xgl = xele.Descendants(XName.Get("gl", "")).Value
            Dim xce = xele.Descendants(XName.Get("ce", "")).Value
            ' With no gl element, the whole XML is treated as a bare grid layout, and custom
            ' editors are not restored.
            If (String.IsNullOrEmpty(xgl)) Then
                GridView1.RestoreLayoutFromString(xele.ToString)
            Else
                GridView1.RestoreLayoutFromString(xgl)
                GridView1.RestoreCustomEditorsFromString(xce)
            End If
            ' The grid border is set to none after every restore, whatever the saved layout held.
            GridView1.BorderStyle = BorderStyles.NoBorder
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns the GridView rather than the GridControl.
    ''' </summary>
    Public Function GetCoreControl() As Object Implements IpbsControl.GetCoreControl
        Return GridView1
    End Function

    ''' <summary>
    ''' SaveState and LoadState are meant as a pair, so focus can return to the same row handle
    ''' after a reload.
    ''' </summary>
    Sub SaveState() Implements IpbsControl.SaveState
        _focusedRowHandle = GridView1.FocusedRowHandle
    End Sub

    Sub LoadState() Implements IpbsControl.LoadState
        GridView1.FocusedRowHandle = _focusedRowHandle
    End Sub


    ''' <summary>
    ''' Turns the focused row's values into a dictionary, fills the matching placeholders in
    ''' _doubleClickCommand, parses the result as a URL link and passes it to the parent.
    ''' </summary>
    Private Sub GridView1_DoubleClick(sender As Object, e As EventArgs) Handles GridView1.DoubleClick
        Try
            If (GridView1.RowCount = 0) Then Exit Sub

            If Not String.IsNullOrWhiteSpace(_doubleClickCommand) Then

                Dim bform = GetParent(Of UCBase)()
                If bform IsNot Nothing Then

                    Dim obj = GridView1.GetFocusedRow()
                    If obj Is Nothing Then Exit Sub

                    Dim dic = BO.BOFactory.Obj2Dictionary(obj)
                    Dim s As String = _doubleClickCommand.DecorateWithDictionary(dic, False, "")
                    Dim args = velvatixCmdArgs.NewArgsFromURLLink(s)
                    bform.RunURLCommand(args)
                End If
            End If

        Catch ex As Exception
            TextLogger.Log(ex)
        End Try
    End Sub

    
    ''' <summary>
    ''' For each non-empty argument value written in box brackets, such as [Id], collects that
    ''' column's value from every selected data row and joins them with "|". If rows with Id 3 and 7
    ''' are selected, [Id] becomes "3|7". Negative handles, which are group rows, are skipped. A
    ''' placeholder whose column appears in no selected row stays unchanged.
    ''' </summary>
    Private Sub GridView1_RowCheckStateChanged(sender As Object, e As DevExpress.Data.SelectionChangedEventArgs) Handles GridView1.SelectionChanged

        Try
            If (GridView1.RowCount = 0) Then Exit Sub

            If Not String.IsNullOrWhiteSpace(_selectionChangedCommand) Then

                Dim bform = GetParent(Of UCBase)()
                If bform IsNot Nothing Then
                    Dim args As velvatixCmdArgs = velvatixCmdArgs.NewArgsFromURLLink(_selectionChangedCommand)
                    Dim s As String = _selectionChangedCommand

                    Dim indx = GridView1.GetSelectedRows()
                    For Each pair In args.GetNonEmptyDictionary.Values
                        If (pair.InsideBoxBracket()) Then
                            Dim colName = pair.RemoveBoxBracket()
                            Dim lstValues = New List(Of String)
                            For Each r In indx
                                If r >= 0 Then
                                    Dim rowDic = BO.BOFactory.Obj2Dictionary(GridView1.GetRow(r))
                                    If rowDic.ContainsKey(colName) Then
                                        lstValues.Add(rowDic(colName))
                                    End If
                                End If
                            Next
                            If (lstValues.Count > 0) Then
                                Dim sv = String.Join("|", lstValues.ToArray)
                                ' Replace acts on the whole command string, so every occurrence of
                                ' the same placeholder gets the joined values.
                                s = s.Replace(pair, sv)
                            End If
                        End If
                    Next
                    Dim args2 = velvatixCmdArgs.NewArgsFromURLLink(s)
                    bform.RunURLCommand(args2)
                End If
            End If
        Catch ex As Exception
            TextLogger.Log(ex)
        End Try
    End Sub




    ''' <summary>
    ''' Runs _selectCommand the same way the double-click handler runs its command, on each change
    ''' of the focused row.
    ''' </summary>
    Private Sub LayoutView1_FocusedRowChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.FocusedRowChangedEventArgs) Handles GridView1.FocusedRowChanged
        Try
            If (GridView1.RowCount = 0) Then Exit Sub

            If Not String.IsNullOrWhiteSpace(_selectCommand) Then

                Dim bform = GetParent(Of UCBase)()
                If bform IsNot Nothing Then

                    Dim obj = GridView1.GetFocusedRow()
                    If obj Is Nothing Then Exit Sub

                    Dim dic = BO.BOFactory.Obj2Dictionary(obj)
                    Dim s As String = _selectCommand.DecorateWithDictionary(dic, False, "")
                    Dim args = velvatixCmdArgs.NewArgsFromURLLink(s)
                    bform.RunURLCommand(args)

                End If
            End If

        Catch ex As Exception
            TextLogger.Log(ex)
        End Try
    End Sub
End Class
End Namespace
