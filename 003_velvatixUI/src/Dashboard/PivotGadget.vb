' Hosts a pivot grid on the dashboard, fills it from either a query-definition read or a
' data-range read, and keeps its field layout and collapsed state in the gadget's XML settings.
' LoadGadget applies the layout saved by SaveSettingsToXML and read back by RestoreSettingFromXML,
' then reconciles the saved fields with the data's actual columns. RefreshGadget only swaps data
' and keeps the expanded state. Mouse handlers map hits on cells and field values to configured
' commands, a context menu, or a drill-down dialog of the underlying rows.
Imports DevExpress.XtraThemes
Imports velvatix.Helper
Imports DevExpress.UserSkins
Imports DevExpress.Skins
Imports DevExpress.LookAndFeel
Imports velvatix.BO
Imports System.IO
Imports velvatix.UI.Extensions
Imports System.Xml.Linq
Imports DevExpress.XtraPivotGrid
Imports DevExpress.XtraPivotGrid.Customization

Namespace Dashboard
''' <summary>
''' Dashboard
''' </summary>
''' <remarks></remarks>
Partial Public Class PivotGadget
    Inherits UCGadget
    Sub New(ByVal id As String)
        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        If String.IsNullOrWhiteSpace(id) Then
            ' A blank id marks a gadget not yet saved; it gets an id from a fresh GUID's hash
            ' code, which can be negative and so can appear in Name as, for example, "G-1234".
            Me._gadgetID = Guid.NewGuid().GetHashCode()
            Me._isNew = True
        Else
            Me._gadgetID = id
            Me._isNew = False
        End If
        ' The control name is derived from the id, so two gadgets with the same id also share a
        ' name.
        Me.Name = String.Format("G{0}", Me._gadgetID)
    End Sub
    ''' <summary>
    ''' Both strings mirror what is written to and read from the settings XML, and are refreshed
    ''' from the live grid on every save.
    ''' </summary>
    Friend _pivotLayout As String = String.Empty
    Friend _pivotState As String = String.Empty
    ''' <summary>
    ''' Pivot
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function SaveSettingsToXML() As XElement
        Dim x = MyBase.SaveSettingsToXML()

        ' The current layout is captured from the grid, not from the cached field, so the user's
        ' latest field arrangement is the one persisted.
        _pivotLayout = _pivot.SaveLayoutToString()
        x.SetElementValue("_pivotLayout", _pivotLayout)

        _pivotState = _pivot.SaveCollapsedStateToString()
        x.SetElementValue("_pivotState", _pivotState)

        Return x
    End Function
    ''' <summary>
    ''' Pivot
    ''' </summary>
    ''' <param name="xmlStr"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub RestoreSettingFromXML(ByVal xmlStr As String)
        MyBase.RestoreSettingFromXML(xmlStr)
        ' Only the layout is read here; the collapsed state is read from the same settings later
        ' in LoadGadget, after the fields it refers to exist.
        _pivotLayout = StrUtilities.Nz(_settings...<_pivotLayout>.Value, String.Empty)
        ' These view options are set on every restore, so filter and data headers start hidden
        ' whatever was shown before.
        _pivot.OptionsCustomization.CustomizationFormStyle = CustomizationFormStyle.Excel2007
        _pivot.OptionsCustomization.CustomizationFormLayout = CustomizationFormLayout.BottomPanelOnly2by2
        _pivot.OptionsView.ShowFilterHeaders = False
        _pivot.OptionsView.ShowDataHeaders = False
    End Sub

    ''' <summary>
    ''' Pivot
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub ResetLayout()
        ' With the layout cleared, the next RestoreLayoutFromString call in LoadGadget receives an
        ' empty string instead of the saved one.
        _pivotLayout = String.Empty
        Me.RefreshGadget()
    End Sub
    ''' <summary>
    ''' Pivot
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub LoadGadget()
        Try
            Me.Cursor = Cursors.WaitCursor
            If _settings Is Nothing Then Me.ReadGadgetSettingFromRFMSC(GadgetID)
            _pivot.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
            GadgetRootPanel.BorderStyle = _borderStyle
            Dim dt As DataTable
            ' Query-definition data is used only when there is no template and a query id is set;
            ' otherwise the gadget's data range is read.
            If String.IsNullOrWhiteSpace(_template) AndAlso Not String.IsNullOrEmpty(_qdID) Then
                dt = ReadQDData()
            Else
                dt = ReadData(Me.DataRange, False)
            End If

            ' With no data the grid is left unchanged; the cursor is still reset because that line
            ' follows the outer Try.
            If dt Is Nothing Then Exit Try
            _pivot.BeginUpdate()
            Try
                _pivot.DataSource = dt
                ' The column list is captured from freshly retrieved fields before the saved
                ' layout replaces the field collection, so it reflects the data, not the layout.
                _pivot.RetrieveFields()
                Dim fields() As String = _pivot.GetFieldList()
                _pivot.RestoreLayoutFromString(_pivotLayout)

                Dim fds = (From f As PivotGridField In _pivot.Fields Select f.FieldName).ToList()

                ' Columns the saved layout does not know are added to the filter area so they are
                ' available without changing rows or columns, e.g. data A,B,C with layout A,D adds
                ' B and C.
                Dim mvfs = fields.Except(fds)
                If mvfs.Count <> 0 Then
                    For Each fieldname As String In mvfs
                        _pivot.Fields.Add(fieldname, PivotArea.FilterArea)
                    Next
                End If

                ' Layout fields with no matching column are removed; in the same example D is
                ' dropped and A stays where the layout placed it.
                Dim rvfs = fds.Except(fields)
                If rvfs.Count <> 0 Then
                    For Each fieldname As String In rvfs
                        Dim idx As Integer = (From pf As PivotGridField In _pivot.Fields Where pf.FieldName = fieldname Select pf.Index).First
                        _pivot.Fields.RemoveAt(idx)
                    Next
                End If

                _pivotState = StrUtilities.Nz(_settings...<_pivotState>.Value, String.Empty)
                ' Collapsed state is applied only once the field set matches the data, since it is
                ' keyed to those fields' values.
                _pivot.RestoreCollapsedStateFromString(_pivotState)
                _pivot.Translate()
            Finally
                ' EndUpdate sits in Finally so a failure during reconciliation never leaves the
                ' grid stuck in update mode.
                _pivot.EndUpdate()
            End Try

        Catch ex As Exception
            TextLogger.Log(ex)
            SendMsg(ex)
        End Try
        Me.Cursor = Cursors.Arrow
    End Sub
    ''' <summary>
    ''' Pivot
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub RefreshGadget()
        Try
            Me.Cursor = Cursors.WaitCursor
            MyBase.RefreshGadget()

            Dim dt As DataTable
            If String.IsNullOrWhiteSpace(_template) AndAlso Not String.IsNullOrEmpty(_qdID) Then
                dt = ReadQDData()
            Else
                dt = ReadData(Me.DataRange, False)
            End If
            Using ms As New MemoryStream()
                ' The expanded and collapsed groups are captured before the data source changes,
                ' because rebinding would otherwise reset them.
                _pivot.SaveCollapsedStateToStream(ms)
                _pivot.DataSource = dt
                ' A pivot given its first data here (a template or range just chosen) offers the data's fields.
                If _pivot.Fields.Count = 0 AndAlso dt IsNot Nothing Then _pivot.RetrieveFields()
                _pivot.RefreshData()
                ' Saving left the stream position at its end; rewinding is needed for the load to
                ' read the saved state.
                ms.Seek(0, SeekOrigin.Begin)
                _pivot.LoadCollapsedStateFromStream(ms)
            End Using
        Catch ex As Exception
            TextLogger.Log(ex)
            SendMsg(ex)
        End Try
        Me.Cursor = Cursors.Arrow
    End Sub


    Private Sub _pivot_CustomCellValue(sender As Object, e As PivotCellValueEventArgs) Handles _pivot.CustomCellValue
        ' Any cell whose row field has totals hidden is shown empty instead of its computed value.
        If Not e.RowField Is Nothing AndAlso e.RowField.TotalsVisibility = PivotTotalsVisibility.None Then
            e.Value = Nothing
        End If
    End Sub
    Private Sub _pivot_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles _pivot.MouseDoubleClick
        ' Without a double-click command, CellDoubleClick handles the gesture by opening the
        ' drill-down dialog instead.
        If String.IsNullOrWhiteSpace(_doubleClickCommand) Then
            Exit Sub
        Else
            Dim grid As PivotGridControl = TryCast(sender, PivotGridControl)
            ' The mouse position is converted to grid coordinates so the hit test names the cell
            ' or field value under the pointer.
            Dim point__1 As Point = grid.PointToClient(Control.MousePosition)
            Dim info As PivotGridHitInfo = grid.CalcHitInfo(point__1)

            If info.HitTest = PivotGridHitTest.Cell Then
                MouseHitCell(info, _doubleClickCommand)
            ElseIf info.HitTest = PivotGridHitTest.Value Then
                MouseHitValue(info, _doubleClickCommand)
            End If
        End If
    End Sub


    Private Sub GridView1_PopupMenuShowing(sender As Object, e As PopupMenuShowingEventArgs) Handles _pivot.PopupMenuShowing
        Pivot_PopupMenuShowing(sender, e)
    End Sub

    Private Sub pivotGridControl1_MouseUp(sender As Object, e As MouseEventArgs) Handles _pivot.MouseUp
        Dim grid As PivotGridControl = TryCast(sender, PivotGridControl)
        Dim point__1 As Point = grid.PointToClient(Control.MousePosition)
        Dim info As PivotGridHitInfo = grid.CalcHitInfo(point__1)
        If e.Button = Windows.Forms.MouseButtons.Right Then
            If info.HitTest = PivotGridHitTest.Cell Then
                ' Right-clicking a data cell opens the drill-down menu; right-clicks elsewhere do
                ' nothing.
                AddDrillDownMenu(info)
            ElseIf info.HitTest = PivotGridHitTest.None Then
            End If
        ElseIf e.Button = Windows.Forms.MouseButtons.Left Then
            If info.HitTest = PivotGridHitTest.Cell Then

            ElseIf info.HitTest = PivotGridHitTest.Value Then
                ' A left click on a field value runs the select command, which MouseHitValue skips
                ' when it is blank; left clicks on cells do nothing.
                MouseHitValue(info, _selectCommand)
            End If
        End If
    End Sub
    Private Sub MouseHitCell(ByVal hit As PivotGridHitInfo, ByVal cmd As String)
        Try
            If String.IsNullOrWhiteSpace(cmd) Then Exit Sub
            Dim args As PivotCellEventArgs = hit.CellInfo
            ' The clicked cell is turned into a name-value dictionary that PrepareAndRunCommand
            ' uses for the command.
            Dim dic As Dictionary(Of String, String) = args.GetPivotDicFull()
            PrepareAndRunCommand(cmd, dic)
        Catch ex As Exception
            ' Errors are reported to the user here so a failing command does not escape the mouse
            ' event.
            Me.AlertError(ex)
        End Try
    End Sub

    Private Sub MouseHitValue(ByVal hit As PivotGridHitInfo, ByVal cmd As String)
        Try
            If String.IsNullOrWhiteSpace(cmd) Then Exit Sub
            Dim args As PivotFieldValueHitInfo = hit.ValueInfo
            ' Same path as MouseHitCell, but the dictionary comes from the clicked row or column
            ' header value.
            Dim dic As Dictionary(Of String, String) = args.GetPivotDicFull()
            PrepareAndRunCommand(cmd, dic)
        Catch ex As Exception
            Me.AlertError(ex)

        End Try
    End Sub
    Private Sub AddDrillDownMenu(ByVal hit As PivotGridHitInfo)
        Try
            Dim args As PivotCellEventArgs = hit.CellInfo
            Dim dic As Dictionary(Of String, String) = args.GetPivotDicFull()

            Dim ctxMenu As New DevExpress.Utils.Menu.DXPopupMenu()
            ctxMenu.MenuViewType = DevExpress.Utils.Menu.MenuViewType.Menu
            ' Drill-down items are added only when commands are configured, and the open-template
            ' item only when one is created; the print item is always present.
            If DrillDownCommands.Count > 0 Then
                For Each it In CreateDrillDownMenus(dic)
                    ctxMenu.Items.Add(it)
                Next
            End If
            Dim itOpenTemplate As DevExpress.Utils.Menu.DXMenuItem = CreateOpenTemplateMenu()
            If Not itOpenTemplate Is Nothing Then
                ctxMenu.Items.Add(itOpenTemplate)
            End If

            Dim itPrint As New DevExpress.Utils.Menu.DXMenuItem(
                SatResourceProxy.ResStr("Print"),
                Sub(o, e) _pivot.PrintControl(GadgetID),
                ResourceProxy.GetImg("miniPrint", Nothing)
            )
            ctxMenu.Items.Add(itPrint)
            ' The menu is shown at the hit point over the grid that owns the clicked cell's data
            ' field.
            ctxMenu.Show(New DevExpress.Utils.Menu.SkinMenuManager(UserLookAndFeel.Default), args.DataField.PivotGrid, hit.HitPoint)
        Catch ex As Exception
            Me.AlertError(ex)
        End Try
    End Sub

    Private Sub PivotGridControl1_CellDoubleClick(ByVal sender As Object, ByVal e As PivotCellEventArgs) Handles _pivot.CellDoubleClick
        Try
            If String.IsNullOrWhiteSpace(_doubleClickCommand) Then
                ' The drill-down source holds the underlying data rows that make up the
                ' double-clicked cell's value.
                Dim ds As PivotDrillDownDataSource = e.CreateDrillDownDataSource()
                ' The Using block disposes the dialog once the modal display closes.
                Using frm As New PreviewDataTable(ds, "Drill_" & _gadgetID, "")
                    frm.ShowDialog()
                End Using
            End If
        Catch ex As Exception
            MsgBox.ShowError(ex)
        End Try
    End Sub

End Class
End Namespace
