' Shows the vocabulary list in a grid sheet and handles its commands: import, export, delete and
' edit. The list starts empty in the constructor, is fetched and bound when the control loads, and
' is fetched again whenever the sheet is refreshed. RouteCommand dispatches the command names;
' import and delete both finish with RefreshUCPart so the grid shows the reloaded data. The grid
' layout is stored under the same code, "VOCAQUI", that GetIdValue returns.
Imports velvatix.View

Namespace Apps
Public Class VOCAQUC

    Inherits UCSheet

    Public Overrides Function KeepUC() As Boolean
        Return True
    End Function
    Protected Overrides Function Get_DefaultLayout() As BO.GridExCol()
        ' An upper bound of 5 gives six slots, indices 0 to 5, and idx walks through every one of
        ' them. Only the VocaItem column gets a light yellow background.
        Dim GridExColList(5) As BO.GridExCol

        Dim idx As Integer = 0
        GridExColList(idx) = New BO.GridExCol("VocaItem", True)
        GridExColList(idx)._colorBG = System.Drawing.Color.LightYellow
        idx += 1
        GridExColList(idx) = New BO.GridExCol("Translation1", True)
        idx += 1
        GridExColList(idx) = New BO.GridExCol("Translation2", True)
        idx += 1
        GridExColList(idx) = New BO.GridExCol("Translation3", True)
        idx += 1
        GridExColList(idx) = New BO.GridExCol("Translation4", True)
        idx += 1
        GridExColList(idx) = New BO.GridExCol("Translation5", True)

        Return GridExColList
    End Function
    Public Overrides Function GetIdValue() As Object
        Return "VOCAQUI"
    End Function

    Public Overrides ReadOnly Property PartTitle As String
        Get
            Return Helper.SatResourceProxy.ResStr("Vocabulary")
        End Get
    End Property

    Public Overrides ReadOnly Property Image As System.Drawing.Image
        Get
            Return BO.ResourceProxy.GetImg("VOCA", Nothing)
        End Get
    End Property
    Protected Overrides ReadOnly Property GetLayoutCode As String
        Get
            Return "VOCAQUI"
        End Get
    End Property

    Public Sub New(ByVal Args As velvatix.Helper.velvatixCmdArgs)
        MyBase.New

        'Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Me.SecurityKey = "velvatix.BO.PS.VOCA"
        _args = Args
        ' The sheet starts with an empty list; the Load handler replaces it with the fetched one.
        _List = BO.PS.VOCAs.EmptyVOCAs
    End Sub
   
    Private Sub VOCAQUC_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        _List = BO.PS.VOCAs.GetVOCAs()
        GridControl1.DataSource = _List
    End Sub

    Public Overrides Sub RefreshUCPart()
        Me.Cursor = Cursors.WaitCursor
        ' The cache is invalidated and the sheet reset before GetVOCAs runs, so the fetch and the
        ' rebind happen only after both steps.
        BO.PS.VOCAs.InvalidateCache()
        UCReset()
        _List = BO.PS.VOCAs.GetVOCAs()
        GridControl1.DataSource = _List
        Me.Cursor = Cursors.Arrow
    End Sub
    Public Overrides Function MyActions() As List(Of DevExpress.XtraBars.Docking2010.Views.WindowsUI.DocumentAction)
        Dim acts = MyBase.MyActions
        ' The vocabulary's own commands (RouteCommand), before the base actions: Amend, Post, Delete, TransferIn, TransferOut.
        acts.Insert(0, NewDocumentAction("TransferOut", "-", "", 32))
        ' Each Insert at index 0 pushes the earlier entries to the right, so inserting in reverse
        ' leaves Amend first and TransferOut last, ahead of the base actions.
        acts.Insert(0, NewDocumentAction("TransferIn", "-", "", 32))
        acts.Insert(0, NewDocumentAction("Delete", "-", "", 32))
        acts.Insert(0, NewDocumentAction("Post", "-", "", 32))
        acts.Insert(0, NewDocumentAction("Amend", "-", "", 32))
        Return acts
    End Function
    Protected Overrides Sub UCAmend()
        MyBase.UCAmend()
        Extensions.GridExtentions.UCSheet_InsertDelete(GridView1)
    End Sub

    
    Protected Overrides Sub RouteCommand(ByVal cmd As String)

        Dim lis As List(Of BO.PS.VOCA)
        Try

            ' Command names without a case here, such as Post, fall through to the base
            ' RouteCommand. Create is accepted and does nothing.
            Select Case cmd
                Case "Select"
                    Extensions.GridExtentions.ShowSelectColumn(GridView1)

                Case "TransferOut"
                    Dim fn As String = Helper.FileName.AskSaveAsFileName("Select / enter the file name to save data into")
                    If Not String.IsNullOrEmpty(fn) Then
                        ' The whole bound list is serialized, not just the selected rows. The cast
                        ' requires _List to be a VOCAs, and WriteAllText with False replaces any
                        ' existing file.
                        Dim Content As String = CType(_List, BO.PS.VOCAs).ToXML
                        My.Computer.FileSystem.WriteAllText(fn, Content, False)
                        SendMsg(Helper.SatResourceProxy.ResStr("Data has been transfer out to file {0}"), Helper.spcExtensions.FileName(fn))
                    End If

                Case "TransferIn"
                    Dim dlg As New AskDataSource
                    Using dlg
                        If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            ' A file name pointing to an existing file wins. The dialog's table is
                            ' used only when no such file was given, so an empty name plus a table
                            ' imports the table.
                            If Not String.IsNullOrEmpty(dlg._fileName) AndAlso My.Computer.FileSystem.FileExists(dlg._fileName) Then
                                ' A name ending in "xml" is read as XML text. Any other existing
                                ' file goes to ExcelReader with an empty mapping name.
                                If Helper.spcExtensions.MatchesRegExp(dlg._fileName, "xml$", True) Then
                                    Dim s As String = My.Computer.FileSystem.ReadAllText(dlg._fileName)
                                    BO.PS.VOCAs.ReadVocas(s)
                                Else
                                    Dim rdr As New BO.ExcelReader(dlg._fileName)
                                    Dim dt As DataTable = rdr.ReadMappingRanges("")
                                    BO.PS.VOCAs.ReadVocas(dt)
                                End If
                                RefreshUCPart()

                            ElseIf Not dlg._dt Is Nothing Then
                                BO.PS.VOCAs.ReadVocas(dlg._dt)
                                RefreshUCPart()

                            End If
                        End If
                    End Using


                Case "Create"
                    Exit Select


                Case "Delete"

                    ' Selected rows are collected before asking for confirmation. If the user
                    ' cancels, nothing is deleted and nothing is refreshed.
                    lis = Extensions.GridExtentions.GetSelectedDataItems(Of BO.PS.VOCA)(GridView1)
                    If MsgBox.Confirm(Helper.SatResourceProxy.ResStr("Delete selected translations ?")) = Windows.Forms.DialogResult.OK Then
                        For Each cur As BO.PS.VOCA In lis
                            ' Rows are deleted by their VocaItem value, one call per row, and the
                            ' list is reloaded once after the loop.
                            BO.PS.VOCA.DeleteVOCA(cur.VocaItem)
                        Next
                        RefreshUCPart()
                    End If

                Case "Amend"
                    UCAmend()


                Case "Report", "Excel", "Print"
                    SendCmd(New Helper.velvatixCmdArgs("ERROR") With {.IsUCPart = True}, Nothing)

                Case "Refresh"
                    RefreshUCPart()

                Case Else
                    MyBase.RouteCommand(cmd)

            End Select
        Catch ex As Exception
          
            ' Any exception raised inside a case is reported through SendMsg instead of
            ' propagating, after the cursor is restored.
            Me.Cursor = Cursors.Arrow
            SendMsg(ex)
        End Try

        ' The cursor is reset on every path, including after commands that never changed it.
        Me.Cursor = Cursors.Arrow
    End Sub

    Private Sub FlexcelOutput(cmd As String)
        Dim lis As List(Of Data.DataTable)
        Dim strTemplate As String = "VOCABULARY"
        Me.Cursor = Cursors.WaitCursor

        lis = New List(Of Data.DataTable)
        ' The whole list becomes a single table named "VOCA", which is then filled into the
        ' "VOCABULARY" template.
        lis.Add(BO.List2Table.CreateTable(_List, "VOCA"))

        FlexcelOuput_WithData(lis, strTemplate, cmd, Nothing)
    End Sub

    Public Overrides Sub SaveLayout()
        Extensions.GridExtentions.SaveLayout(GridView1, Me.GetLayoutCode)
    End Sub

    Protected Overrides Sub RestoreLayout()
        ' Read back from where SaveLayout writes it.
        Extensions.GridExtentions.RestoreLayout(GridView1, Me.GetLayoutCode)
    End Sub
End Class
End Namespace
