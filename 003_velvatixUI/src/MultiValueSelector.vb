' Shows a multi-row picker dialog, built on ValueSelector, that returns the chosen items' codes as
' one comma-joined string. SelectValues filters the list, hands it to the form and shows it
' modally. It reads back _codes only when the dialog closes with OK; otherwise the caller's old
' values come back. On load the grid switches to checkbox multi-selection, and the "Select"
' command turns the checked rows into codes.
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Base
Imports velvatix.Helper

Public Class MultiValueSelector
    Inherits ValueSelector

    ''' <summary>
    ''' Holds the result; the Select command sets it and SelectValues reads it after OK.
    ''' </summary>
    Private _codes As String
    Public Sub New()
        _codes = String.Empty

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Any exception is logged and the form closed before OK is set, so SelectValues returns the
    ''' old values.
    ''' </summary>
    Protected Overrides Sub RouteCommand(ByVal cmd As String)
        Try
            Select Case cmd
                Case "Select"
                    Dim slist As List(Of String) = New List(Of String)
                    If GridView1.GetSelectedRows.Count > 0 Then
                        For Each rh In GridView1.GetSelectedRows
                            ' Negative handles are group rows, which hold no data object, so they
                            ' are skipped.
                            If rh >= 0 Then
                                Dim row = GridView1.GetRow(rh)
                                ' The code comes from IInfo.Code, else from the first column of a
                                ' DataRowView, else from the row's text.
                                If TypeOf row Is IInfo Then
                                    slist.Add(DirectCast(row, velvatix.Helper.IInfo).Code)
                                ElseIf TypeOf (row) Is System.Data.DataRowView Then
                                    Dim cd = CType(row, DataRowView)(0).ToString
                                    slist.Add(cd)
                                Else
                                    slist.Add(row.ToString)
                                End If
                            End If
                        Next
                    Else
                        ' With nothing checked, only the focused row is used, so a plain Select
                        ' still yields one code.
                        If GridView1.GetFocusedRow IsNot Nothing Then
                            Dim row = GridView1.GetFocusedRow
                            If TypeOf row Is IInfo Then
                                slist.Add(DirectCast(row, velvatix.Helper.IInfo).Code)
                            ElseIf TypeOf (row) Is System.Data.DataRowView Then
                                Dim cd = CType(row, DataRowView)(0).ToString
                                slist.Add(cd)
                            Else
                                slist.Add(row.ToString)
                            End If
                        End If
                    End If
                    If slist.Count > 0 Then
                        ' For example, rows coded A and B give "A,B".
                        _codes = String.Join(",", slist.ToArray)
                    Else
                        ' An empty pick keeps the previous value instead of clearing it.
                        _codes = oldValue
                    End If
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                Case Else
                    MyBase.RouteCommand(cmd)
            End Select
        Catch ex As Exception
            velvatix.Helper.TextLogger.Log(ex)
            Me.Close()
        End Try
    End Sub

    Public Shared Function SelectValues(ByVal infoList As IEnumerable, _
                                        Optional ByVal prompt As String = "", _
                                        Optional ByVal oldValues As String = "", _
                                        Optional ByVal filters As Dictionary(Of String, String) = Nothing, _
                                        Optional ByVal Shortcommand As String = "") As String
        ' A null list returns oldValues without showing the dialog.
        If infoList Is Nothing Then Return oldValues
        If String.IsNullOrEmpty(Shortcommand) Then Shortcommand = ValueSelector.DetectPartCommand(infoList)
        infoList = velvatix.BO.LinkSources.FilterInfoList(infoList, filters)

        Dim sl As New MultiValueSelector
        Try
            sl._list = infoList
            sl.Text = prompt
            sl.InfoListShortCommand = Shortcommand
            sl.oldValue = oldValues
            Dim res As String = oldValues
            If sl.ShowDialog = Windows.Forms.DialogResult.OK Then
                res = sl._codes
            End If
            Return res
        Finally
            ' Runs even if ShowDialog throws.
            If sl IsNot Nothing Then sl.Dispose()
        End Try
    End Function

    Private Sub MultiValueSelector_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'lưới chọn dòng nhiều hơn 1
        GridView1.OptionsSelection.MultiSelect = True
        ' Ticked rows become the selection that GetSelectedRows returns in RouteCommand.
        GridView1.OptionsSelection.MultiSelectMode = GridMultiSelectMode.CheckBoxRowSelect
        GridView1.OptionsSelection.ShowCheckBoxSelectorInColumnHeader = DevExpress.Utils.DefaultBoolean.True
        GridView1.OptionsSelection.ShowCheckBoxSelectorInGroupRow = DevExpress.Utils.DefaultBoolean.True
    End Sub
End Class
