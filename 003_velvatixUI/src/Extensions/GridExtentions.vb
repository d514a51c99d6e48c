' Extension methods and shared event handlers that configure DevExpress grid views. Captions come
' from the resource proxy, and preset option bundles turn a GridView into a read-only selector or
' sheet. Layouts are saved, restored and deleted through one of three stores, chosen by the
' module-level _layoutRepository field. Custom column editors and band images are serialized to
' XML strings so they can be rebuilt later by matching column field names or band names. The
' decorate methods attach GridView1_RowStyle and GridView1_CustomDrawGroupRow, and
' GridView_PopupMenuShowing builds header menus whose items carry a command and target tuple that
' OnCustomMenu_Clicked dispatches on. The public save and restore methods set the view's layout
' option flags before touching any store, because those flags decide which parts are written and
' read.
Imports System.Windows.Forms
Imports System.Text.RegularExpressions
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraLayout
Imports DevExpress.XtraNavBar
Imports velvatix.UI.Core
Imports velvatix.Helper
Imports DevExpress.XtraGrid.Views
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.Grid
Imports System.Drawing
Imports System.Collections.Generic
Imports System.Linq
Imports Extensions
Imports velvatix.UI.Forms
Imports System.Reflection
Imports DevExpress.XtraGrid.Menu
Imports DevExpress.Utils
Imports DevExpress.Utils.Menu
Imports velvatix.UI.Controls
Imports System.ComponentModel
Imports DevExpress.XtraGrid.Views.Layout
Imports DevExpress.XtraGrid.GridExtension
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports DevExpress.Skins
Imports DevExpress.LookAndFeel
Imports velvatix.Helper.Core
Imports velvatix.Helper.Repository
Imports System.Xml.Linq
Imports velvatix.BO
Imports System.IO
Imports velvatix.BO.PCM
Imports velvatix.BO.LA
Imports velvatix.UI.Dashboard
Imports velvatix.Helper.RTTI
Imports DevExpress.Data.Filtering
Imports DevExpress.Data
Imports DevExpress.XtraGrid.Views.Base.ViewInfo
Imports DevExpress.XtraEditors.Repository
Imports System.Collections
Imports System.Security
Imports velvatix.UI.Core.Extensions

Namespace Extensions
    ''' <summary>
    ''' Members here are shared by every grid in the process, including the layout-store choice and
    ''' the row font cache.
    ''' </summary>
    Public Module GridExtentions

#Region "   Layout Methods & Function   "
        ''' <summary>
        ''' Base code reused by every store: it names the subfolder under the layout folder, a
        ''' segment of the registry path, the prefix of the repository key, and the lookup group
        ''' passed when saving to the entity store.
        ''' </summary>
        Private Const RF_BaseCode As String = "Grid"
        ''' <summary>
        ''' Selects the store used by SaveLayout, RestoreLayout and ResetLayout. Any value other
        ''' than EntityDB or SystemRegistry falls through to the file store, and that includes the
        ''' LocalFile default.
        ''' </summary>
        Private _layoutRepository As LayoutKeeper = LayoutKeeper.LocalFile

        ''' <summary>
        ''' Sets each column caption from its CustomizationCaption when one is set, otherwise from
        ''' the resource text keyed by FieldName, so a caption customized by the user survives
        ''' re-translation. Hidden columns are translated too, because the loop walks all Columns
        ''' and not only the visible ones.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Sub Translate(pGrid As DevExpress.XtraGrid.Views.Grid.GridView)
            For Each col As DevExpress.XtraGrid.Columns.GridColumn In pGrid.Columns
                If String.IsNullOrEmpty(col.CustomizationCaption) Then
                    col.Caption = SatResourceProxy.ResStr(col.FieldName)
                Else
                    col.Caption = col.CustomizationCaption
                End If
            Next
        End Sub
        ''' <summary>
        ''' LayoutView counterpart of the GridView overload, with the same rule:
        ''' CustomizationCaption wins, otherwise the resource text for the field name is used.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Sub Translate(pGrid As DevExpress.XtraGrid.Views.Layout.LayoutView)
            For Each col As DevExpress.XtraGrid.Columns.LayoutViewColumn In pGrid.Columns
                If String.IsNullOrEmpty(col.CustomizationCaption) Then
                    col.Caption = SatResourceProxy.ResStr(col.FieldName)
                Else
                    col.Caption = col.CustomizationCaption
                End If
            Next
        End Sub
        ''' <summary>
        ''' Walks the band tree depth first, translating each band before its children. The lookup
        ''' key is the band Name rather than a field name, so renaming a band changes which resource
        ''' text it receives.
        ''' </summary>
        Private Sub TranslateBands(bands As List(Of GridBand))
            For Each Band As GridBand In bands
                If String.IsNullOrEmpty(Band.CustomizationCaption) Then
                    Band.Caption = SatResourceProxy.ResStr(Band.Name)
                Else
                    Band.Caption = Band.CustomizationCaption
                End If

                ' Children is cast to GridBand so the same list-taking routine can recurse. An
                ' empty child list ends the recursion for that branch.
                Dim children As List(Of GridBand) = _
                    Band.Children.Select(Function(b) CType(b, GridBand)).ToList

                TranslateBands(children)
            Next
        End Sub
        ''' <summary>
        ''' Translates the band hierarchy through TranslateBands and then the banded columns, using
        ''' the same CustomizationCaption-first rule as the other overloads.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Sub Translate(pGrid As BandedGridView)
            Dim bands As List(Of GridBand) = _
                pGrid.Bands.Select(Function(b) CType(b, GridBand)).ToList

            TranslateBands(bands)

            For Each col As BandedGridColumn In pGrid.Columns
                If String.IsNullOrEmpty(col.CustomizationCaption) Then
                    col.Caption = SatResourceProxy.ResStr(col.FieldName)
                Else
                    col.Caption = col.CustomizationCaption
                End If
            Next
        End Sub
        ''' <summary>
        ''' Builds on Decorate_As_SelectorGrid and then reshapes the column set for picking a
        ''' record: key columns are pulled to the front and most others are hidden. Unlike
        ''' Translate, every caption here is overwritten from the resource text for its field name,
        ''' so any CustomizationCaption is ignored.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Sub Decorate_As_InfoSelector(pGrid As DevExpress.XtraGrid.Views.Grid.GridView)

            Decorate_As_SelectorGrid(pGrid)

            ' Field names are collected once so the checks below never index Columns by a name
            ' that is absent.
            Dim colsname As List(Of String) = pGrid.Columns.Select(Function(col) col.FieldName).ToList

            ' Key columns land at fixed positions: Code at 0, LookUp or Lookup at 1, and
            ' Description at 2 (or Descriptn when Description is absent). When both lookup
            ' spellings exist, Lookup is assigned index 1 last.
            If colsname.Contains("Code") Then pGrid.Columns("Code").VisibleIndex = 0
            If colsname.Contains("LookUp") Then pGrid.Columns("LookUp").VisibleIndex = 1
            If colsname.Contains("Lookup") Then pGrid.Columns("Lookup").VisibleIndex = 1

            If colsname.Contains("Description") Then
                pGrid.Columns("Description").VisibleIndex = 2
            ElseIf colsname.Contains("Descriptn") Then
                pGrid.Columns("Descriptn").VisibleIndex = 2
            End If

            For Each col As DevExpress.XtraGrid.Columns.GridColumn In pGrid.Columns
                ' Filtering compares against the displayed text, so filters match what the user
                ' sees rather than the underlying value.
                col.FilterMode = ColumnFilterMode.DisplayText
                col.Caption = SatResourceProxy.ResStr(col.FieldName)

                ' Any column placed after the third visible slot is hidden unless its field name
                ' matches the list of kept names. For example, Status at index 5 stays visible
                ' while Remarks at index 5 is hidden. Columns already hidden have VisibleIndex -1
                ' and are left as they are.
                If col.VisibleIndex > 2 AndAlso Not col.FieldName.MatchesRegExp("Status|Suspend|Category|DataAccessGroup|Telephone|Contact|Mode|NextNumber|UseDaily|DayLimit|FromAcct|ToAcct|AccntType", True) Then
                    col.Visible = False
                End If
            Next

            ' AddHandler has no duplicate check, so decorating the same view twice attaches both
            ' handlers twice and each runs twice per row.
            AddHandler pGrid.RowStyle, AddressOf GridView1_RowStyle
            AddHandler pGrid.CustomDrawGroupRow, AddressOf GridView1_CustomDrawGroupRow
        End Sub
        <System.Runtime.CompilerServices.Extension()>
        Public Sub StartFinding(pGridView As DevExpress.XtraGrid.Views.Grid.GridView)
            pGridView.ShowFindPanel()
            pGridView.ShowFindPanel()
        End Sub
        ''' <summary>
        ''' Turns the view into a read-only picker. The group panel is hidden, and the find panel is
        ''' always shown and searches as soon as the user types. Editing, adding and deleting are
        ''' disabled. Decorate_As_InfoSelector calls this first and then adjusts the columns.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Sub Decorate_As_SelectorGrid(pGrid As DevExpress.XtraGrid.Views.Grid.GridView)

            pGrid.OptionsView.ShowGroupPanel = False
            pGrid.OptionsView.ShowHorizontalLines = DefaultBoolean.True
            pGrid.OptionsSelection.EnableAppearanceFocusedRow = True
            pGrid.OptionsCustomization.AllowQuickHideColumns = True
            pGrid.OptionsFind.AllowFindPanel = True
            pGrid.OptionsFind.AlwaysVisible = True
            pGrid.OptionsFind.FindMode = FindMode.Always

            pGrid.OptionsFilter.AllowFilterEditor = True

            pGrid.OptionsBehavior.Editable = False
            pGrid.OptionsBehavior.AllowAddRows = DefaultBoolean.False
            pGrid.OptionsBehavior.AllowDeleteRows = DefaultBoolean.False
            ' Groups open expanded, so a picker that arrives grouped still shows its rows without
            ' extra clicks.
            pGrid.OptionsBehavior.AutoExpandAllGroups = True
            pGrid.OptionsBehavior.AllowFixedGroups = DefaultBoolean.Default
        End Sub
        ''' <summary>
        ''' Read-only sheet preset. Columns keep their own widths and scroll horizontally instead of
        ''' being squeezed to fit. The find panel can be opened but is hidden by default, and the
        ''' row-style and group-row handlers are attached. UCSheet_InsertDelete reverses the edit,
        ''' add and delete restrictions set here.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Sub Decorate_As_UCSheet(pGrid As DevExpress.XtraGrid.Views.Grid.GridView)
            pGrid.OptionsView.ColumnAutoWidth = False
            pGrid.OptionsSelection.EnableAppearanceFocusedRow = True
            pGrid.OptionsCustomization.AllowQuickHideColumns = True
            pGrid.OptionsFind.AllowFindPanel = True
            pGrid.OptionsFind.AlwaysVisible = False
            pGrid.OptionsFind.FindMode = FindMode.Default

            pGrid.OptionsFilter.AllowFilterEditor = True

            pGrid.OptionsBehavior.Editable = False
            pGrid.OptionsBehavior.AllowAddRows = DefaultBoolean.False
            pGrid.OptionsBehavior.AllowDeleteRows = DefaultBoolean.False
            pGrid.OptionsBehavior.AutoExpandAllGroups = True
            pGrid.OptionsBehavior.AllowFixedGroups = DefaultBoolean.Default

            AddHandler pGrid.RowStyle, AddressOf GridView1_RowStyle
            AddHandler pGrid.CustomDrawGroupRow, AddressOf GridView1_CustomDrawGroupRow
        End Sub

#Region "    Sub Layout Repositories    "
#Region "SaveLayout Routing"
        ''' <summary>
        ''' Stores the view's layout under pLayoutCode in the store picked by _layoutRepository.
        ''' Grid, banded and layout views store appearance and all options. Any exception, including
        ''' one raised by the store, is logged and swallowed, so the caller does not learn that a
        ''' save failed.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Sub SaveLayout(pView As DevExpress.XtraGrid.Views.Base.BaseView, pLayoutCode As String)
            Try
                Dim pGrid As DevExpress.XtraGrid.Views.Grid.GridView
                Dim pBandedGrid As DevExpress.XtraGrid.Views.BandedGrid.BandedGridView
                Dim pLayout As DevExpress.XtraGrid.Views.Layout.LayoutView
                Dim pExplorer As DevExpress.XtraGrid.Views.WinExplorer.WinExplorerView

                pGrid = TryCast(pView, DevExpress.XtraGrid.Views.Grid.GridView)
                If pGrid IsNot Nothing Then
                    pGrid.OptionsLayout.StoreAppearance = True
                    pGrid.OptionsLayout.StoreAllOptions = True
                    pGrid.OptionsLayout.Columns.StoreAllOptions = True
                    pGrid.OptionsLayout.Columns.StoreAppearance = True
                Else
                    pBandedGrid = TryCast(pView, DevExpress.XtraGrid.Views.BandedGrid.BandedGridView)
                    If pBandedGrid IsNot Nothing Then
                        pBandedGrid.OptionsLayout.StoreAppearance = True
                        pBandedGrid.OptionsLayout.StoreAllOptions = True
                        pBandedGrid.OptionsLayout.Columns.StoreAllOptions = True
                        pBandedGrid.OptionsLayout.Columns.StoreAppearance = True
                    Else
                        pLayout = TryCast(pView, DevExpress.XtraGrid.Views.Layout.LayoutView)
                        If pLayout IsNot Nothing Then
                            pLayout.OptionsLayout.StoreAppearance = True
                            pLayout.OptionsLayout.StoreAllOptions = True
                            pLayout.OptionsLayout.Columns.StoreAllOptions = True
                            pLayout.OptionsLayout.Columns.StoreAppearance = True
                        Else
                            pExplorer = TryCast(pView, DevExpress.XtraGrid.Views.WinExplorer.WinExplorerView)
                            ' Explorer views store appearance only and exclude their other options
                            ' here, whereas SaveLayoutToString stores them all.
                            If pExplorer IsNot Nothing Then
                                pExplorer.OptionsLayout.StoreAppearance = True
                                pExplorer.OptionsLayout.StoreAllOptions = False
                                pExplorer.OptionsLayout.Columns.StoreAllOptions = False
                                pExplorer.OptionsLayout.Columns.StoreAppearance = True
                            End If
                        End If
                    End If
                End If

                ' The dispatch matches RestoreLayout and ResetLayout, so a layout saved under one
                ' setting is found again only while _layoutRepository keeps the same value.
                Select Case _layoutRepository
                    Case LayoutKeeper.EntityDB
                        SaveLayoutToEntityDB(pView, pLayoutCode)
                    Case LayoutKeeper.SystemRegistry
                        SaveLayoutToRegistry(pView, pLayoutCode)
                    Case Else
                        SaveLayoutToFile(pView, pLayoutCode)
                End Select
            Catch ex As Exception
                TextLogger.Log(ex)
            End Try
        End Sub
        ''' <summary>
        ''' Reads the layout stored under pLayoutCode back into the view from the same store that
        ''' SaveLayout used. The option flags are set first because they control which parts of the
        ''' stored layout are applied. Exceptions from the store are not caught in this method and
        ''' reach the caller, unlike in SaveLayout and ResetLayout.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Sub RestoreLayout(pView As DevExpress.XtraGrid.Views.Base.BaseView, pLayoutCode As String)
            Dim pGrid As DevExpress.XtraGrid.Views.Grid.GridView = TryCast(pView, DevExpress.XtraGrid.Views.Grid.GridView)
            Dim pBandedGrid As DevExpress.XtraGrid.Views.BandedGrid.BandedGridView
            Dim pLayout As DevExpress.XtraGrid.Views.Layout.LayoutView
            Dim pExplorer As DevExpress.XtraGrid.Views.WinExplorer.WinExplorerView

            If pGrid IsNot Nothing Then
                pGrid.OptionsLayout.StoreAppearance = True
                pGrid.OptionsLayout.StoreAllOptions = True
                pGrid.OptionsLayout.Columns.StoreAllOptions = True
                pGrid.OptionsLayout.Columns.StoreAppearance = True
            Else
                pBandedGrid = TryCast(pView, DevExpress.XtraGrid.Views.BandedGrid.BandedGridView)
                If pBandedGrid IsNot Nothing Then
                    pBandedGrid.OptionsLayout.StoreAppearance = True
                    pBandedGrid.OptionsLayout.StoreAllOptions = True
                    pBandedGrid.OptionsLayout.Columns.StoreAllOptions = True
                    pBandedGrid.OptionsLayout.Columns.StoreAppearance = True
                Else
                    pLayout = TryCast(pView, DevExpress.XtraGrid.Views.Layout.LayoutView)
                    If pLayout IsNot Nothing Then
                        pLayout.OptionsLayout.StoreAppearance = True
                        pLayout.OptionsLayout.StoreAllOptions = True
                        pLayout.OptionsLayout.Columns.StoreAllOptions = True
                        pLayout.OptionsLayout.Columns.StoreAppearance = True
                    Else
                        pExplorer = TryCast(pView, DevExpress.XtraGrid.Views.WinExplorer.WinExplorerView)
                        If pExplorer IsNot Nothing Then
                            pExplorer.OptionsLayout.StoreAppearance = True
                            pExplorer.OptionsLayout.StoreAllOptions = False
                            pExplorer.OptionsLayout.Columns.StoreAllOptions = False
                            pExplorer.OptionsLayout.Columns.StoreAppearance = True
                        End If
                    End If
                End If
            End If

            Select Case _layoutRepository
                Case LayoutKeeper.EntityDB
                    RestoreLayoutFromEntityDB(pView, pLayoutCode)
                Case LayoutKeeper.SystemRegistry
                    RestoreLayoutFromRegistry(pView, pLayoutCode)
                Case Else
                    RestoreLayoutFromFile(pView, pLayoutCode)
            End Select
        End Sub
        ''' <summary>
        ''' Removes the stored layout for pLayoutCode without touching the view on screen, so the
        ''' next RestoreLayout finds nothing for that code. Failures are logged and swallowed.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Sub ResetLayout(pView As DevExpress.XtraGrid.Views.Base.BaseView, pLayoutCode As String)
            Try
                Dim pGrid As DevExpress.XtraGrid.Views.Grid.GridView = TryCast(pView, DevExpress.XtraGrid.Views.Grid.GridView)

                Select Case _layoutRepository
                    Case LayoutKeeper.EntityDB
                        DeleteLayoutEntityDB(pLayoutCode)
                    Case LayoutKeeper.SystemRegistry
                        DeleteLayoutRegistry(pLayoutCode)
                    Case Else
                        DeleteLayoutFile(pLayoutCode)
                End Select
            Catch ex As Exception
                TextLogger.Log(ex)
            End Try
        End Sub
#End Region

#Region "SaveLayoutToStream()"
        ''' <summary>
        ''' Serializes the view layout in memory and returns it as a string via GZip.Stream2String,
        ''' for callers that keep the layout themselves. Unlike SaveLayout, a WinExplorerView here
        ''' also stores all options, its visual options and its column layout.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Function SaveLayoutToString(pView As DevExpress.XtraGrid.Views.Base.BaseView) As String
            Dim pGrid As DevExpress.XtraGrid.Views.Grid.GridView = TryCast(pView, DevExpress.XtraGrid.Views.Grid.GridView)
            Dim pBandedGrid As DevExpress.XtraGrid.Views.BandedGrid.BandedGridView
            Dim pLayout As DevExpress.XtraGrid.Views.Layout.LayoutView
            Dim pExplorer As DevExpress.XtraGrid.Views.WinExplorer.WinExplorerView

            If pGrid IsNot Nothing Then
                pGrid.OptionsLayout.StoreAppearance = True
                pGrid.OptionsLayout.StoreAllOptions = True
                pGrid.OptionsLayout.Columns.StoreAllOptions = True
                pGrid.OptionsLayout.Columns.StoreAppearance = True
            Else
                pBandedGrid = TryCast(pView, DevExpress.XtraGrid.Views.BandedGrid.BandedGridView)
                If pBandedGrid IsNot Nothing Then
                    pBandedGrid.OptionsLayout.StoreAppearance = True
                    pBandedGrid.OptionsLayout.StoreAllOptions = True
                    pBandedGrid.OptionsLayout.Columns.StoreAllOptions = True
                    pBandedGrid.OptionsLayout.Columns.StoreAppearance = True
                Else
                    pLayout = TryCast(pView, DevExpress.XtraGrid.Views.Layout.LayoutView)
                    If pLayout IsNot Nothing Then
                        pLayout.OptionsLayout.StoreAppearance = True
                        pLayout.OptionsLayout.StoreAllOptions = True
                        pLayout.OptionsLayout.Columns.StoreAllOptions = True
                        pLayout.OptionsLayout.Columns.StoreAppearance = True
                    Else
                        pExplorer = TryCast(pView, DevExpress.XtraGrid.Views.WinExplorer.WinExplorerView)
                        If pExplorer IsNot Nothing Then
                            pExplorer.OptionsLayout.StoreAppearance = True
                            pExplorer.OptionsLayout.StoreAllOptions = True
                            pExplorer.OptionsLayout.Columns.StoreAllOptions = True
                            pExplorer.OptionsLayout.Columns.StoreAppearance = True
                            pExplorer.OptionsLayout.StoreVisualOptions = True
                            pExplorer.OptionsLayout.Columns.StoreLayout = True
                        End If
                    End If
                End If
            End If

            ' The Using block disposes the MemoryStream only after the string has been produced
            ' from it.
            Using ms As New MemoryStream()
                pView.SaveLayoutToStream(ms)
                Return GZip.Stream2String(ms)
            End Using
        End Function
        ''' <summary>
        ''' Applies a layout string to the view. Null, empty or whitespace input returns at once and
        ''' leaves the current layout untouched. The text is written straight into a stream with no
        ''' decoding step, so the string must already be in the form RestoreLayoutFromStream reads.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Sub RestoreLayoutFromString(pView As DevExpress.XtraGrid.Views.Base.BaseView, pLayoutString As String)

            If String.IsNullOrWhiteSpace(pLayoutString) Then Exit Sub

            Dim pGrid As DevExpress.XtraGrid.Views.Grid.GridView
            Dim pBandedGrid As DevExpress.XtraGrid.Views.BandedGrid.BandedGridView
            Dim pLayout As DevExpress.XtraGrid.Views.Layout.LayoutView
            Dim pExplorer As DevExpress.XtraGrid.Views.WinExplorer.WinExplorerView

            pGrid = TryCast(pView, DevExpress.XtraGrid.Views.Grid.GridView)
            If pGrid IsNot Nothing Then
                pGrid.OptionsLayout.StoreAppearance = True
                pGrid.OptionsLayout.StoreAllOptions = True
                pGrid.OptionsLayout.Columns.StoreAllOptions = True
                pGrid.OptionsLayout.Columns.StoreAppearance = True
            Else
                pBandedGrid = TryCast(pView, DevExpress.XtraGrid.Views.BandedGrid.BandedGridView)
                If pBandedGrid IsNot Nothing Then
                    pBandedGrid.OptionsLayout.StoreAppearance = True
                    pBandedGrid.OptionsLayout.StoreAllOptions = True
                    pBandedGrid.OptionsLayout.Columns.StoreAllOptions = True
                    pBandedGrid.OptionsLayout.Columns.StoreAppearance = True
                Else
                    pLayout = TryCast(pView, DevExpress.XtraGrid.Views.Layout.LayoutView)
                    If pLayout IsNot Nothing Then
                        pLayout.OptionsLayout.StoreAppearance = True
                        pLayout.OptionsLayout.StoreAllOptions = True
                        pLayout.OptionsLayout.Columns.StoreAllOptions = True
                        pLayout.OptionsLayout.Columns.StoreAppearance = True
                    Else
                        pExplorer = TryCast(pView, DevExpress.XtraGrid.Views.WinExplorer.WinExplorerView)
                        If pExplorer IsNot Nothing Then
                            pExplorer.OptionsLayout.StoreAppearance = True
                            pExplorer.OptionsLayout.StoreAllOptions = True
                            pExplorer.OptionsLayout.Columns.StoreAllOptions = True
                            pExplorer.OptionsLayout.Columns.StoreAppearance = True
                            pExplorer.OptionsLayout.StoreVisualOptions = True
                            pExplorer.OptionsLayout.Columns.StoreLayout = True
                        End If
                    End If
                End If
            End If

            Using ms As New MemoryStream()
                ' StreamWriter uses its default UTF-8 encoding. Flush pushes the buffered text
                ' into ms, and the position is reset to 0 so the restore reads from the first byte
                ' instead of from the end.
                Dim sw As New StreamWriter(ms)
                sw.Write(pLayoutString)
                sw.Flush()
                ms.Position = 0
                pView.RestoreLayoutFromStream(ms)
            End Using
        End Sub
#End Region

#Region "SaveLayout Implementations"
        ''' <summary>
        ''' Builds the path layout folder\Grid\code.ppl and creates the Grid subfolder on first use,
        ''' so a save never fails because the directory is missing. For example, code Orders gives
        ''' layout folder\Grid\Orders.ppl. The code is used verbatim, so characters invalid in file
        ''' names make the path invalid.
        ''' </summary>
        Private Function GetLayoutFileName_Base(pLayoutCode As String) As String
            Dim rootPath As String = My.Computer.FileSystem.CombinePath(FileRepository.GetLayOutFolder(), RF_BaseCode)
            If Not My.Computer.FileSystem.DirectoryExists(rootPath) Then
                My.Computer.FileSystem.CreateDirectory(rootPath)
            End If

            Return My.Computer.FileSystem.CombinePath(FileRepository.GetLayOutFolder(), String.Format("{0}\{1}.ppl", RF_BaseCode, pLayoutCode))
        End Function
        ''' <summary>
        ''' Registry path for the layout: a fixed prefix followed by the base code and the layout
        ''' code, so each code gets its own key.
        ''' </summary>
        Private Function GetRegistryPath_Base(pLayoutCode As String) As String
            Return String.Format("SPC Technology\Phoebus\Layouts\{0}\{1}", RF_BaseCode, pLayoutCode)
        End Function
        ''' <summary>
        ''' Key in the entity repository; for example, code Orders becomes Grid_Orders. Save,
        ''' restore and delete all build the key through this helper, so they address the same item.
        ''' </summary>
        Private Function Get_RFMSC_Key_Base(pLayoutCode As String) As String
            Return String.Format("{0}_{1}", RF_BaseCode, pLayoutCode)
        End Function
        ''' <summary>
        ''' Writes the layout as XML to the .ppl path resolved for the code.
        ''' </summary>
        Private Sub SaveLayoutToFile(pView As DevExpress.XtraGrid.Views.Base.BaseView, pLayoutCode As String)
            Dim configFileName As String = GetLayoutFileName_Base(pLayoutCode)
            pView.SaveLayoutToXml(configFileName)
        End Sub
        ''' <summary>
        ''' Delegates to the view's own registry persistence under the per-code path.
        ''' </summary>
        Private Sub SaveLayoutToRegistry(pView As DevExpress.XtraGrid.Views.Base.BaseView, pLayoutCode As String)
            Dim pRegistryLocation = GetRegistryPath_Base(pLayoutCode)
            pView.SaveLayoutToRegistry(pRegistryLocation)
        End Sub
        ''' <summary>
        ''' Saves the full layout into the repository. The layout bytes are taken from a memory
        ''' stream, compressed to a string with Compressor, and stored under the Grid_code key with
        ''' the base code as lookup group.
        ''' </summary>
        Private Sub SaveLayoutToEntityDB(pView As DevExpress.XtraGrid.Views.Base.BaseView, pLayoutCode As String)
            Dim mem As MemoryStream = New MemoryStream()
            pView.SaveLayoutToStream(mem, DevExpress.Utils.OptionsLayoutBase.FullLayout)

            ' SaveLayoutToStream leaves the position at the end of the data. Rewinding is required
            ' before the bytes are read back out; otherwise the copy would start past the data.
            mem.Position = 0
            ' The byte count comes from the stream length, so the array holds exactly the layout
            ' that was written.
            Dim bin As Byte() = GZip.Stream2ByteArray(mem, CInt(mem.Length))
            Dim sBin As String = Compressor.Compress(bin)

            Dim rp As New velvatix.BO.RFMSCRepository()
            rp.SaveToRepositoryWithLookup(Get_RFMSC_Key_Base(pLayoutCode), sBin, False, RF_BaseCode)
        End Sub
#End Region

#Region "RestoreLayout Implementations"
        ''' <summary>
        ''' Mirror of SaveLayoutToFile. The shared path helper also creates the folder, so only the
        ''' file itself can be absent.
        ''' </summary>
        Private Sub RestoreLayoutFromFile(pView As DevExpress.XtraGrid.Views.Base.BaseView, pLayoutCode As String)
            Dim configFileName = GetLayoutFileName_Base(pLayoutCode)
            pView.RestoreLayoutFromXml(configFileName)
        End Sub
        Private Sub RestoreLayoutFromRegistry(pView As DevExpress.XtraGrid.Views.Base.BaseView, pLayoutCode As String)
            Dim pRegistryLocation = GetRegistryPath_Base(pLayoutCode)
            pView.RestoreLayoutFromRegistry(pRegistryLocation)
        End Sub
        ''' <summary>
        ''' Reverses SaveLayoutToEntityDB step by step: load the compressed string by key,
        ''' decompress it to bytes, wrap the bytes in a stream at position 0, and restore the full
        ''' layout. The steps must stay the inverse of the save path for the bytes to round-trip.
        ''' </summary>
        Private Sub RestoreLayoutFromEntityDB(pView As DevExpress.XtraGrid.Views.Base.BaseView, pLayoutCode As String)
            Dim rp As New velvatix.BO.RFMSCRepository()
            Dim sBin = rp.LoadFromRepository(Get_RFMSC_Key_Base(pLayoutCode), False)
            Dim bin As Byte() = Compressor.Decompress2Bytes(sBin)

            Dim mem As MemoryStream = New MemoryStream(bin)
            pView.RestoreLayoutFromStream(mem, DevExpress.Utils.OptionsLayoutBase.FullLayout)
        End Sub
#End Region

#Region "DeleteLayout Implementations"
        ''' <summary>
        ''' Deletes the .ppl file only when it exists, so resetting a code that was never saved does
        ''' nothing.
        ''' </summary>
        Private Sub DeleteLayoutFile(pLayoutCode As String)
            If My.Computer.FileSystem.FileExists(GetLayoutFileName_Base(pLayoutCode)) Then
                My.Computer.FileSystem.DeleteFile(GetLayoutFileName_Base(pLayoutCode))
            End If
        End Sub
        Private Sub DeleteLayoutRegistry(pLayoutCode As String)
            ExceptionThower.BusinessRuleStop("not implemented yet")
        End Sub
        ''' <summary>
        ''' Removes the repository item under the same Grid_code key used by save and restore.
        ''' </summary>
        Private Sub DeleteLayoutEntityDB(pLayoutCode As String)
            Dim rp As New velvatix.BO.RFMSCRepository()
            rp.DeleteItem(Get_RFMSC_Key_Base(pLayoutCode))
        End Sub
#End Region

#End Region

#Region "Save & Restore Layout of custom editor"
        ''' <summary>
        ''' Maps each field name to its column for lookups by name. When two columns share a
        ''' FieldName, the first in Columns order wins and the later ones cannot be reached through
        ''' this map.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Function MyColumns(pView As DevExpress.XtraGrid.Views.Grid.GridView) As Dictionary(Of String, GridColumn)
            Dim result = New Dictionary(Of String, GridColumn)
            For Each col As GridColumn In pView.Columns
                If Not result.ContainsKey(col.FieldName) Then result.Add(col.FieldName, col)
            Next

            Return result
        End Function
        ''' <summary>
        ''' Returns True only when every name in cols, after trimming, is the field name of some
        ''' column in the view. A null or empty list returns False. For example, a list of Code and
        ''' ' Name ' needs columns named Code and Name.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Function HavingColumns(pView As GridView, cols As List(Of String)) As Boolean
            If cols Is Nothing OrElse cols.Count = 0 Then Return False

            Dim dic As Dictionary(Of String, GridColumn) = MyColumns(pView)

            For Each s As String In cols
                If Not dic.ContainsKey(s.Trim) Then Return False
            Next

            Return True
        End Function

        ''' <summary>
        ''' Writes one XML element per column whose editor is one of the handled types, under a
        ''' repositories root, with the FieldName in the Column attribute. Columns with no editor or
        ''' another editor type produce nothing. Element names must match those searched for by the
        ''' RestoreCustomEditors methods, including ProressBar and the riRadio element expected from
        ''' riRadio.SaveSettings.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Function SaveCustomEditorsToString(pView As DevExpress.XtraGrid.Views.Grid.GridView) As String
            Dim cols As GridColumnCollection = pView.Columns

            Dim repositories As XElement = <repositories></repositories>

            For Each col As DevExpress.XtraGrid.Columns.GridColumn In cols
                ' The ElseIf chain picks the first matching type, so a class that derives from two
                ' handled types is written in the form of the earlier branch.
                If col.ColumnEdit Is Nothing Then
                    'Do nothing
                ElseIf TypeOf col.ColumnEdit Is DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit Then
                    Dim riCheck As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit = TryCast(col.ColumnEdit, DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit)
                    If riCheck IsNot Nothing Then
                        ' The check style is stored as its integer value and each picture as
                        ' Base64 PNG text, so the whole editor fits in attributes.
                        Dim checkRoot As XElement = <CheckEdit
                                                        Column=<%= col.FieldName %>
                                                        CheckStyle=<%= CInt(riCheck.CheckStyle) %>
                                                        PictureChecked=<%= riCheck.PictureChecked.ToBase64String(System.Drawing.Imaging.ImageFormat.Png) %>
                                                        PictureUnchecked=<%= riCheck.PictureUnchecked.ToBase64String(System.Drawing.Imaging.ImageFormat.Png) %>
                                                        PictureGrayed=<%= riCheck.PictureGrayed.ToBase64String(System.Drawing.Imaging.ImageFormat.Png) %>/>

                        repositories.Add(checkRoot)
                    End If
                ElseIf TypeOf col.ColumnEdit Is DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox Then
                    Dim riImageCombo As DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox = TryCast(col.ColumnEdit, DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox)
                    If riImageCombo IsNot Nothing Then
                        Dim imageComboRoot As XElement = <ImageComboBox Column=<%= col.FieldName %>></ImageComboBox>

                        For Each ImageItem As DevExpress.XtraEditors.Controls.ImageComboBoxItem In riImageCombo.Items
                            ' Value is written as text through CStr, with Nothing becoming an
                            ' empty string. It comes back as a String on restore, so an integer
                            ' value 3 is reloaded as the string 3.
                            Dim imageItemRoot As XElement = <item
                                                                ImageIndex=<%= ImageItem.ImageIndex %>
                                                                Value=<%= Nz(CStr(ImageItem.Value), String.Empty) %>
                                                                Description=<%= ImageItem.Description %>/>
                            imageComboRoot.Add(imageItemRoot)
                        Next
                        repositories.Add(imageComboRoot)
                    End If
                ElseIf TypeOf col.ColumnEdit Is velvatix.UI.Controls.riGraphicsEdit Then
                    Dim priGraphicEdit As velvatix.UI.Controls.riGraphicsEdit = TryCast(col.ColumnEdit, velvatix.UI.Controls.riGraphicsEdit)
                    If priGraphicEdit IsNot Nothing Then
                        ' Only NullText is kept for graphics editors; a restored editor otherwise
                        ' starts from its defaults.
                        Dim imageEditRoot As XElement = <GraphicsEdit Column=<%= col.FieldName %> NullText=<%= priGraphicEdit.NullText %>></GraphicsEdit>
                        repositories.Add(imageEditRoot)
                    End If
                ElseIf TypeOf col.ColumnEdit Is velvatix.UI.Forms.riButtonEdit Then
                    Dim priButtonEdit As velvatix.UI.Forms.riButtonEdit = TryCast(col.ColumnEdit, velvatix.UI.Forms.riButtonEdit)
                    If priButtonEdit IsNot Nothing Then
                        ' The mask is stored as element text produced by SaveMaskToString, and the
                        ' restore side reads it back with RestoreMaskFromString.
                        Dim buttonEditRoot As XElement = <ButtonEdit Column=<%= col.FieldName %>>
                                                             <Mask><%= priButtonEdit.Mask.SaveMaskToString %></Mask>
                                                         </ButtonEdit>
                        repositories.Add(buttonEditRoot)
                    End If
                ElseIf TypeOf col.ColumnEdit Is velvatix.UI.Forms.riTextEdit Then
                    Dim priTextEdit As velvatix.UI.Forms.riTextEdit = TryCast(col.ColumnEdit, velvatix.UI.Forms.riTextEdit)
                    If priTextEdit IsNot Nothing Then
                        Dim textEditRoot As XElement = <TextEdit Column=<%= col.FieldName %>>
                                                           <Mask><%= priTextEdit.Mask.SaveMaskToString %></Mask>
                                                       </TextEdit>
                        repositories.Add(textEditRoot)
                    End If
                ElseIf TypeOf col.ColumnEdit Is DevExpress.XtraEditors.Repository.RepositoryItemProgressBar Then
                    Dim ProgressBar As DevExpress.XtraEditors.Repository.RepositoryItemProgressBar = TryCast(col.ColumnEdit, DevExpress.XtraEditors.Repository.RepositoryItemProgressBar)
                    If ProgressBar IsNot Nothing Then
                        ' No settings are stored for progress bars, because restore reapplies the
                        ' same fixed progress style.
                        Dim progressRoot As XElement = <ProressBar Column=<%= col.FieldName %>></ProressBar>
                        repositories.Add(progressRoot)
                    End If
                ElseIf TypeOf col.ColumnEdit Is DevExpress.XtraEditors.Repository.RepositoryItemSearchLookUpEdit Then
                    Dim riCombo As DevExpress.XtraEditors.Repository.RepositoryItemSearchLookUpEdit = TryCast(col.ColumnEdit, DevExpress.XtraEditors.Repository.RepositoryItemSearchLookUpEdit)
                    If riCombo IsNot Nothing Then
                        ' Only the display and value member names are saved, not the data source,
                        ' so the lookup needs its data bound again after restore.
                        Dim ComboRoot As XElement = <SearchLookUpEdit Column=<%= col.FieldName %>>
                                                        <DisplayMember><%= riCombo.DisplayMember %></DisplayMember>
                                                        <ValueMember><%= riCombo.ValueMember %></ValueMember>
                                                    </SearchLookUpEdit>

                        repositories.Add(ComboRoot)
                    End If
                ElseIf TypeOf col.ColumnEdit Is DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit Then
                    Dim MemoEdit As DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit = TryCast(col.ColumnEdit, DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit)
                    If MemoEdit IsNot Nothing Then
                        ' Memo editors carry no settings; the element only records that the column
                        ' uses one.
                        Dim MemoRoot As XElement = <MemoEdit Column=<%= col.FieldName %>></MemoEdit>
                        repositories.Add(MemoRoot)
                    End If
                ElseIf TypeOf col.ColumnEdit Is velvatix.UI.Forms.riRadio Then
                    Dim riR = TryCast(col.ColumnEdit, velvatix.UI.Forms.riRadio)
                    If riR IsNot Nothing Then
                        ' riRadio writes its own element through SaveSettings, and
                        ' RestoreCustomEditors_riRadio later hands that element back to
                        ' RestoreSettings.
                        repositories.Add(riR.SaveSettings(col.FieldName))
                    End If
                End If

            Next

            Return repositories.ToString
        End Function
        ''' <summary>
        ''' Rebuilds column editors from a string made by SaveCustomEditorsToString; blank input
        ''' returns immediately. Each editor kind is handled by its own pass over the whole XML. A
        ''' parse error, or a failure in any pass, is logged and skips the passes after it.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Sub RestoreCustomEditorsFromString(pView As GridView, pLayoutString As String)
            If String.IsNullOrWhiteSpace(pLayoutString) Then Exit Sub

            Try
                ' Columns are matched by field name, so a saved element whose column no longer
                ' exists is skipped silently.
                Dim dic As Dictionary(Of String, GridColumn) = MyColumns(pView)

                Dim xRoot As XElement = XElement.Parse(pLayoutString)
                RestoreCustomEditors_CheckEdit(xRoot, pView, dic)
                RestoreCustomEditors_ImageComboBox(xRoot, pView, dic)
                RestoreCustomEditors_GraphicEdit(xRoot, pView, dic)
                RestoreCustomEditors_TextEdit(xRoot, pView, dic)
                RestoreCustomEditors_ButtonEdit(xRoot, pView, dic)
                RestoreCustomEditors_ProgressBar(xRoot, pView, dic)
                RestoreCustomEditors_riComboBox(xRoot, pView, dic)
                RestoreCustomEditors_MemoEdit(xRoot, pView, dic)
                RestoreCustomEditors_riRadio(xRoot, pView, dic)
            Catch ex As Exception
                TextLogger.Log(ex)
            End Try

        End Sub
        ''' <summary>
        ''' Pattern shared by every restore pass. If the column's editor is already of the expected
        ''' type, it is reused. If the column has no editor, a new one is created and assigned. If
        ''' the column holds an editor of another type, TryCast gives Nothing and the element is
        ''' skipped.
        ''' </summary>
        Private Sub RestoreCustomEditors_CheckEdit(xele As XElement, pView As DevExpress.XtraGrid.Views.Grid.GridView, dic As Dictionary(Of String, GridColumn))
            For Each checkEdit As XElement In xele...<CheckEdit>
                Dim colName As String = checkEdit.@Column
                Dim ckStyle As Integer = checkEdit.@CheckStyle.ToInteger
                Dim ckImageTrue As Image = checkEdit.@PictureChecked.ToImg
                Dim ckImageFalse As Image = checkEdit.@PictureUnchecked.ToImg
                Dim ckImageGrayed As Image = checkEdit.@PictureGrayed.ToImg

                If dic.ContainsKey(colName) Then

                    Dim riCheck As DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
                    If dic(colName).ColumnEdit IsNot Nothing Then
                        riCheck = TryCast(dic(colName).ColumnEdit, DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit)
                    Else
                        riCheck = New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit()
                        dic(colName).ColumnEdit = riCheck
                    End If

                    If riCheck IsNot Nothing Then
                        riCheck.CheckStyle = ckStyle
                        riCheck.PictureChecked = ckImageTrue
                        riCheck.PictureUnchecked = ckImageFalse
                        riCheck.PictureGrayed = ckImageGrayed
                    End If
                End If
            Next
        End Sub
        ''' <summary>
        ''' Items from the XML are appended to whatever the editor already holds, so restoring twice
        ''' onto the same editor lists each item twice.
        ''' </summary>
        Private Sub RestoreCustomEditors_ImageComboBox(xele As XElement, pView As DevExpress.XtraGrid.Views.Grid.GridView, dic As Dictionary(Of String, GridColumn))
            For Each imageCombo As XElement In xele...<ImageComboBox>
                Dim riImageCombo As DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox
                Dim colName As String = imageCombo.@Column
                If dic.ContainsKey(colName) Then

                    If dic(colName).ColumnEdit IsNot Nothing Then
                        riImageCombo = TryCast(dic(colName).ColumnEdit, DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox)
                    Else
                        riImageCombo = New DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox()
                        dic(colName).ColumnEdit = riImageCombo
                    End If

                    If riImageCombo IsNot Nothing Then
                        For Each ComboItem As XElement In imageCombo...<item>
                            riImageCombo.Items.Add(New DevExpress.XtraEditors.Controls.ImageComboBoxItem(ComboItem.@Description, ComboItem.@Value, ComboItem.@ImageIndex.ToInteger))
                        Next

                        ' SmallImages is looked up again by column name rather than stored, so the
                        ' saved ImageIndex values fit only while that image list keeps the same
                        ' order.
                        riImageCombo.SmallImages = velvatixImageList.GetStatusImageList(colName)
                    End If
                End If
            Next
        End Sub
        Private Sub RestoreCustomEditors_GraphicEdit(xele As XElement, pView As DevExpress.XtraGrid.Views.Grid.GridView, dic As Dictionary(Of String, GridColumn))
            For Each grahpEdit As XElement In xele...<GraphicsEdit>
                Dim riGraphicEdit As velvatix.UI.Controls.riGraphicsEdit
                Dim colName As String = grahpEdit.@Column
                If dic.ContainsKey(colName) Then

                    If dic(colName).ColumnEdit IsNot Nothing Then
                        riGraphicEdit = TryCast(dic(colName).ColumnEdit, velvatix.UI.Controls.riGraphicsEdit)
                    Else
                        riGraphicEdit = New velvatix.UI.Controls.riGraphicsEdit()
                        dic(colName).ColumnEdit = riGraphicEdit
                    End If

                    If riGraphicEdit IsNot Nothing Then
                        ' A missing NullText attribute yields Nothing, which Nz turns into an
                        ' empty string.
                        riGraphicEdit.NullText = Nz(grahpEdit.@NullText, String.Empty)
                    End If
                End If
            Next
        End Sub
        ''' <summary>
        ''' Restores the mask and then copies the column's cell appearance into the editor, so the
        ''' editor draws like the surrounding cells.
        ''' </summary>
        Private Sub RestoreCustomEditors_TextEdit(xele As XElement, pView As DevExpress.XtraGrid.Views.Grid.GridView, dic As Dictionary(Of String, GridColumn))
            For Each textEdit As XElement In xele...<TextEdit>
                Dim riTextEdit As velvatix.UI.Forms.riTextEdit
                Dim colName As String = textEdit.@Column
                If dic.ContainsKey(colName) Then

                    If dic(colName).ColumnEdit IsNot Nothing Then
                        riTextEdit = TryCast(dic(colName).ColumnEdit, velvatix.UI.Forms.riTextEdit)
                    Else
                        riTextEdit = New velvatix.UI.Forms.riTextEdit()
                        dic(colName).ColumnEdit = riTextEdit
                    End If

                    If riTextEdit IsNot Nothing Then
                        ' Value on an empty element sequence is Nothing, so a TextEdit element
                        ' without a Mask child keeps the editor's current mask.
                        Dim maskInfo As String = Nz(textEdit...<Mask>.Value, String.Empty)
                        If Not String.IsNullOrEmpty(maskInfo) Then riTextEdit.Mask.Assign(maskInfo.RestoreMaskFromString)

                        ' AssignInternal copies the AppearanceCell as it is now, so later changes
                        ' to the column appearance are not carried into the editor.
                        riTextEdit.Appearance.AssignInternal(dic(colName).AppearanceCell)
                    End If
                End If
            Next
        End Sub
        ''' <summary>
        ''' Same steps as the text editor pass, applied to the project's button editor.
        ''' </summary>
        Private Sub RestoreCustomEditors_ButtonEdit(xele As XElement, pView As DevExpress.XtraGrid.Views.Grid.GridView, dic As Dictionary(Of String, GridColumn))
            For Each ButtonEdit As XElement In xele...<ButtonEdit>
                Dim riButtonEdit As velvatix.UI.Forms.riButtonEdit
                Dim colName As String = ButtonEdit.@Column
                If dic.ContainsKey(colName) Then

                    If dic(colName).ColumnEdit IsNot Nothing Then
                        riButtonEdit = TryCast(dic(colName).ColumnEdit, velvatix.UI.Forms.riButtonEdit)
                    Else
                        riButtonEdit = New velvatix.UI.Forms.riButtonEdit()
                        dic(colName).ColumnEdit = riButtonEdit
                    End If

                    If riButtonEdit IsNot Nothing Then
                        Dim maskInfo As String = Nz(ButtonEdit...<Mask>.Value, String.Empty)
                        If Not String.IsNullOrEmpty(maskInfo) Then riButtonEdit.Mask.Assign(maskInfo.RestoreMaskFromString)

                        riButtonEdit.Appearance.AssignInternal(dic(colName).AppearanceCell)
                    End If
                End If
            Next
        End Sub
        ''' <summary>
        ''' Every restored progress bar gets the same fixed look: title shown as a percentage,
        ''' horizontal, solid. Nothing is read from the XML except the column name.
        ''' </summary>
        Private Sub RestoreCustomEditors_ProgressBar(xele As XElement, pView As DevExpress.XtraGrid.Views.Grid.GridView, dic As Dictionary(Of String, GridColumn))
            For Each ProgressBar As XElement In xele...<ProressBar>
                Dim riProgressBar As DevExpress.XtraEditors.Repository.RepositoryItemProgressBar
                Dim colName As String = ProgressBar.@Column
                If dic.ContainsKey(colName) Then

                    If dic(colName).ColumnEdit IsNot Nothing Then
                        riProgressBar = TryCast(dic(colName).ColumnEdit, DevExpress.XtraEditors.Repository.RepositoryItemProgressBar)
                    Else
                        riProgressBar = New DevExpress.XtraEditors.Repository.RepositoryItemProgressBar()
                        dic(colName).ColumnEdit = riProgressBar
                    End If

                    If riProgressBar IsNot Nothing Then
                        riProgressBar.ShowTitle = True
                        riProgressBar.PercentView = True
                        riProgressBar.ProgressKind = DevExpress.XtraEditors.Controls.ProgressKind.Horizontal
                        riProgressBar.ProgressViewStyle = DevExpress.XtraEditors.Controls.ProgressViewStyle.Solid
                    End If
                End If
            Next
        End Sub
        ''' <summary>
        ''' For a column without an editor, a riCombo is created and held as a
        ''' RepositoryItemSearchLookUpEdit. Member names fall back to the editor's current ones when
        ''' their elements are absent.
        ''' </summary>
        Private Sub RestoreCustomEditors_riComboBox(xele As XElement, pView As DevExpress.XtraGrid.Views.Grid.GridView, dic As Dictionary(Of String, GridColumn))
            For Each riCombo As XElement In xele...<SearchLookUpEdit>
                Dim riC As DevExpress.XtraEditors.Repository.RepositoryItemSearchLookUpEdit
                Dim colName As String = riCombo.@Column
                If dic.ContainsKey(colName) Then

                    If dic(colName).ColumnEdit IsNot Nothing Then
                        riC = TryCast(dic(colName).ColumnEdit, DevExpress.XtraEditors.Repository.RepositoryItemSearchLookUpEdit)
                    Else
                        riC = New velvatix.UI.Forms.riCombo()
                        dic(colName).ColumnEdit = riC
                    End If

                    If riC IsNot Nothing Then
                        ' Nz keeps the current member when the element is missing, because Value
                        ' on an empty sequence is Nothing.
                        riC.ValueMember = Nz(riCombo...<ValueMember>.Value, riC.ValueMember)
                        riC.DisplayMember = Nz(riCombo...<DisplayMember>.Value, riC.DisplayMember)
                    End If
                End If
            Next
        End Sub
        ''' <summary>
        ''' Applies band images saved by SaveBandImages. The string is decompressed and parsed into
        ''' a map from band name to alignment and image. Each top-level band, and each of its direct
        ''' children whose Name is in the map, receives the image and alignment; bands nested deeper
        ''' are not visited. Errors after decompression are logged and stop the remaining updates.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Sub RestoreBandImages(pView As BandedGridView, pimages As String)
            If String.IsNullOrWhiteSpace(pimages) Then Exit Sub

            pimages = Compressor.Decompress(pimages)
            Try
                Dim xRoot As XElement = XElement.Parse(pimages)

                Dim bandimagesInfo As Dictionary(Of String, Tuple(Of StringAlignment, Image)) = New Dictionary(Of String, Tuple(Of StringAlignment, Image))()
                For Each imgitem As XElement In xRoot...<img>
                    Dim bandName As String = Nz(imgitem.@id, String.Empty)
                    Dim bandImg As Image = Nz(imgitem.Value, String.Empty).ToImg
                    ' A missing ImageAlignment attribute falls back to the numeric text of
                    ' StringAlignment.Near, so such entries align near.
                    Dim bandImageAlignment As Integer = Nz(imgitem.@ImageAlignment, CStr(StringAlignment.Near)).ToInteger()
                    ' When two entries share an id, only the first is kept.
                    If Not bandimagesInfo.ContainsKey(bandName) Then
                        bandimagesInfo.Add(bandName, New Tuple(Of StringAlignment, Image)(bandImageAlignment, bandImg))
                    End If
                Next

                For Each Band As GridBand In pView.Bands
                    If bandimagesInfo.ContainsKey(Band.Name) Then
                        Band.Image = bandimagesInfo(Band.Name).Item2
                        Band.ImageAlignment = bandimagesInfo(Band.Name).Item1
                    End If

                    If Band.HasChildren Then
                        For Each BChild In Band.Children
                            If bandimagesInfo.ContainsKey(BChild.Name) Then
                                BChild.Image = bandimagesInfo(BChild.Name).Item2
                                BChild.ImageAlignment = bandimagesInfo(BChild.Name).Item1
                            End If
                        Next
                    End If
                Next

            Catch ex As Exception
                TextLogger.Log(ex)
            End Try
        End Sub
        ''' <summary>
        ''' Only guarantees that the column has a memo editor. An existing memo editor is left as it
        ''' is, and no further settings are read.
        ''' </summary>
        Private Sub RestoreCustomEditors_MemoEdit(xele As XElement, pView As DevExpress.XtraGrid.Views.Grid.GridView, dic As Dictionary(Of String, GridColumn))
            For Each riMemoEdit As XElement In xele...<MemoEdit>
                Dim riM As DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit
                Dim colName As String = riMemoEdit.@Column
                If dic.ContainsKey(colName) Then

                    If dic(colName).ColumnEdit IsNot Nothing Then
                        riM = TryCast(dic(colName).ColumnEdit, DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit)
                    Else
                        riM = New DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit()
                        dic(colName).ColumnEdit = riM
                    End If

                End If
            Next
        End Sub
        ''' <summary>
        ''' Collects the images of top-level bands and their direct children, keyed by band Name.
        ''' They are written as img elements holding Base64 PNG text under a _bandimages root, and
        ''' the XML string is compressed. Bands without an image are left out, and two bands with
        ''' the same Name make Dictionary.Add throw. A null view returns an empty string, which
        ''' RestoreBandImages treats as nothing to do.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Function SaveBandImages(pView As BandedGridView) As String
            If pView Is Nothing Then Return String.Empty

            Dim bandimagesInfo As Dictionary(Of String, Tuple(Of StringAlignment, Image)) = New Dictionary(Of String, Tuple(Of StringAlignment, Image))()
            For Each Band As GridBand In pView.Bands
                If Band.Image IsNot Nothing Then bandimagesInfo.Add(Band.Name, New Tuple(Of StringAlignment, Image)(Band.ImageAlignment, Band.Image))

                If Band.HasChildren Then
                    For Each BChild In Band.Children
                        If BChild.Image IsNot Nothing Then bandimagesInfo.Add(BChild.Name, New Tuple(Of StringAlignment, Image)(BChild.ImageAlignment, BChild.Image))
                    Next
                End If
            Next

            Dim xRoot = New XElement("_bandimages")
            xRoot.Add(bandimagesInfo.Select(Function(ByVal itm As KeyValuePair(Of String, Tuple(Of StringAlignment, Image))) _
                                                <img id=<%= itm.Key %> ImageAlignment=<%= CInt(itm.Value.Item1) %>><%= itm.Value.Item2.ToBase64String(System.Drawing.Imaging.ImageFormat.Png) %></img>))
            Dim sRoot As String = xRoot.ToString
            Return Compressor.Compress(sRoot)
        End Function
        ''' <summary>
        ''' The element passed to RestoreSettings is the riRadio element itself, matching what
        ''' SaveSettings produced for that column.
        ''' </summary>
        Private Sub RestoreCustomEditors_riRadio(xele As XElement, pView As DevExpress.XtraGrid.Views.Grid.GridView, dic As Dictionary(Of String, GridColumn))
            For Each riRadio As XElement In xele...<riRadio>
                Dim riR As velvatix.UI.Forms.riRadio
                Dim colName As String = riRadio.@Column
                If dic.ContainsKey(colName) Then

                    If dic(colName).ColumnEdit IsNot Nothing Then
                        riR = TryCast(dic(colName).ColumnEdit, velvatix.UI.Forms.riRadio)
                    Else
                        riR = New velvatix.UI.Forms.riRadio()
                        dic(colName).ColumnEdit = riR
                    End If

                    If riR IsNot Nothing Then
                        riR.RestoreSettings(riRadio)
                    End If
                End If
            Next
        End Sub
#End Region


        ''' <summary>
        ''' Makes the listed columns the only visible ones, ordered by ColSet. All columns are
        ''' hidden first, then each entry shows its column unless Hide or NotUsed is set. An entry
        ''' that names a missing column, or fails in any other way, is skipped silently.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Sub ArrangeMyColumnsWithLayout(ByRef GridEx1 As DevExpress.XtraGrid.Views.Grid.GridView, ByVal ColSet As IEnumerable(Of GridExCol))

            If ColSet Is Nothing Then Exit Sub
            If GridEx1 Is Nothing Then
                Exit Sub
            End If
            If GridEx1.Columns Is Nothing OrElse GridEx1.Columns.Count = 0 Then
                Exit Sub
            End If

            Dim GC As DevExpress.XtraGrid.Columns.GridColumn
            For Each GC In GridEx1.Columns
                GC.Visible = False
            Next

            Dim mCount As Integer = GridEx1.Columns.Count

            For i As Integer = 0 To ColSet.Count - 1

                Try

                    ' A missing name returns Nothing, so the first member access inside With
                    ' raises and the empty Catch moves to the next entry.
                    GC = GridEx1.Columns(ColSet(i).Name)

                    With GC
                        'Visibility & order
                        .Visible = Not ColSet(i).Hide AndAlso Not ColSet(i).NotUsed

                        If ColSet(i).NotUsed Then
                            'to be deleted later by user
                            GC.Caption = "zzzzz"
                        Else
                            If ColSet(i).Position = 0 Then
                                ' Position 0 means no explicit slot, so the list index decides
                                ' instead. Both values are shifted by one and capped at the last
                                ' index: with 5 columns, entry 0 gets index 1 and Position 7 gets
                                ' index 4.
                                .VisibleIndex = Math.Min(i + 1, mCount - 1)
                            Else
                                .VisibleIndex = Math.Min(ColSet(i).Position + 1, mCount - 1)
                            End If
                            'Coption & appearance
                            If Not String.IsNullOrEmpty(ColSet(i).CaptionKey) Then
                                .Name = ColSet(i).CaptionKey
                            End If
                            If ColSet(i).Far Then
                                .AppearanceCell.TextOptions.HAlignment = HorzAlignment.Far
                            End If
                        End If
                    End With

                    GC = Nothing
                Catch ex As Exception
                End Try
            Next

        End Sub

        ''' <summary>
        ''' Applies per-column formatting from ColSet inside BeginUpdate and EndUpdate, so the grid
        ''' redraws once at the end. Entries marked NotUsed remove their column from the view
        ''' instead of hiding it; the others go to DecorateGridExCol. A failure on one entry is
        ''' logged with its name and index and the loop continues; the log is flushed before
        ''' EndUpdate.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Sub DecorateMeWithLayout(ByRef GridEx1 As DevExpress.XtraGrid.Views.Grid.GridView, ByVal ColSet As IEnumerable(Of GridExCol))
            If ColSet Is Nothing Then Exit Sub
            If (GridEx1 Is Nothing OrElse GridEx1.Columns Is Nothing OrElse (GridEx1.Columns IsNot Nothing AndAlso GridEx1.Columns.Count = 0)) Then
                Exit Sub
            End If

            GridEx1.BeginUpdate()
            For i As Integer = 0 To ColSet.Count - 1
                Try
                    Dim col As GridColumn
                    ' A name with no column yields Nothing here, and any exception that follows is
                    ' logged by the Catch.
                    col = GridEx1.Columns(ColSet(i).Name)
                    If ColSet(i).NotUsed Then
                        GridEx1.Columns.Remove(col)
                        Continue For
                    End If

                    DecorateGridExCol(col, ColSet(i))

                Catch ex As Exception
                    TextLogger.Log(ex)
                    TextLogger.Log(String.Format("error on {0} column no : {1}", ColSet(i).Name, i))
                End Try
            Next
            TextLogger.Flush()
            GridEx1.EndUpdate()
        End Sub
        ''' <summary>
        ''' Applies one GridExCol: display and summary format, edit permission, count summary,
        ''' background colour and caption. The caption comes from the explicit Caption, else the
        ''' field header in the category map, else a code cut from the column name and looked up in
        ''' NDInfoList. A found code whose Category is empty hides the column; a name that yields no
        ''' code keeps its caption.
        ''' </summary>
        Private Sub DecorateGridExCol(col As GridColumn, colinfo As GridExCol)
            With col

                'Format
                If Not String.IsNullOrEmpty(colinfo.FormatString) Then
                    ' A custom format also becomes the summary format; for example, FormatString
                    ' #,##0.00 gives the summary format {0:#,##0.00}. The summary type is taken
                    ' from the entry's aggregate whenever a format exists.
                    .DisplayFormat.FormatString = colinfo.FormatString
                    .DisplayFormat.FormatType = FormatType.Custom
                    If Not String.IsNullOrWhiteSpace(colinfo.FormatString) Then
                        .SummaryItem.DisplayFormat = "{0:" & colinfo.FormatString & "}"
                    End If
                    .SummaryItem.SummaryType = colinfo._agregate
                End If


                ' Editable only ever grants editing; False leaves AllowEdit as it was.
                If colinfo.Editable Then
                    .OptionsColumn.AllowEdit = True
                End If

                ' A Count aggregate sets the summary even without a format string, and it
                ' right-aligns the cells.
                If colinfo._agregate = AggregateFunction.Count Then
                    .SummaryItem.SummaryType = colinfo._agregate
                    .AppearanceCell.TextOptions.HAlignment = HorzAlignment.Far
                End If

                ' An unset Color reports its Name as 0, so entries with no background colour are
                ' skipped.
                If colinfo._colorBG.Name <> CStr(0) Then
                    col.AppearanceCell.BackColor = colinfo._colorBG
                End If


                If Not String.IsNullOrEmpty(colinfo.Caption) Then
                    .Caption = colinfo.Caption
                Else
                    Dim mylacod As String
                    Dim mycatmap As CATMAPInfo = Nothing
                    If CATMAPInfoList.ContainsCode(colinfo.Name, mycatmap) Then
                        .Caption = mycatmap.FieldHeader
                    Else
                        ' Extracts a letter-digit code at the end of the name after ANAL_, ANAL,
                        ' Anal or AnalDesc: ANAL_T1 gives T1 and AnalDescB2 gives B2. A code
                        ' between path separators also matches (a\T3\b gives T3), as does one
                        ' after a final separator. Names that start with Nc or NC and end in a
                        ' digit are taken whole. No match gives an empty string.
                        mylacod = Regex.Match(colinfo.Name, "(?<=ANAL_)[A-Z][0-9]$|(?<=ANAL)[A-Z][0-9]$|(?<=Anal)[A-Z][0-9]$|(?<=[\\\/])[A-Z][0-9](?=[\\\/]+)|(?<=[\\\/])[A-Z][0-9]$|^Nc.+[0-9]$|^NC.+[0-9]$|(?<=AnalDesc)[A-Z][0-9]$").ToString

                        If Not String.IsNullOrEmpty(mylacod) Then
                            Dim ND As NDInfo = NDInfoList.GetNDInfo(mylacod)
                            If ND.Category <> "" Then
                                .Caption = ND.Description
                            Else
                                .Visible = False
                            End If
                        End If
                    End If

                End If

            End With
        End Sub
#End Region

#Region "   Grid Events   "
        ''' <summary>
        ''' Rewrites a group row header as caption: value - description. The description source
        ''' comes from the column Tag when set, else from the source code mapped to the field name.
        ''' For example, caption Branch, group value 'B01  ' and a matching item North give Branch:
        ''' B01 - North. When no source is found, the default group text stays.
        ''' </summary>
        Public Sub GridView1_CustomDrawGroupRow(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.RowObjectCustomDrawEventArgs)
            Dim View As DevExpress.XtraGrid.Views.Grid.GridView = CType(sender, DevExpress.XtraGrid.Views.Grid.GridView)
            Try
                ' Only group row info carries GroupText; other draw calls return without changes.
                Dim info As DevExpress.XtraGrid.Views.Grid.ViewInfo.GridGroupRowInfo = TryCast(e.Info, DevExpress.XtraGrid.Views.Grid.ViewInfo.GridGroupRowInfo)
                If info Is Nothing Then Return

                Dim col As GridColumn = info.Column
                Dim val As String = Convert.ToString(View.GetGroupRowValue(e.RowHandle, col))
                Dim source As String = String.Empty
                Dim sourceInfoList As Object

                If col.Tag IsNot Nothing Then
                    source = col.Tag.ToString
                    sourceInfoList = LinkSources.DetectInfoListBySourceCode(source)
                Else
                    source = col.FieldName
                    sourceInfoList = LinkSources.DetectInfoListBySourceCode(LinkSources.GetSourceCodeByKey(source))
                End If

                If sourceInfoList IsNot Nothing Then
                    Dim ValCopy As String = Nz(val, String.Empty).TrimEnd()

                    ' sourceInfoList is an Object, so Count and indexing are resolved at run time,
                    ' and the IList checks guard those calls. An empty list gives the translated
                    ' Empty text for a blank value and No Desc otherwise.
                    If TypeOf sourceInfoList Is IList AndAlso sourceInfoList.Count = 0 Then
                        If String.IsNullOrEmpty(ValCopy) Then
                            info.GroupText = String.Format("{0}: {1}", col.GetCaption, SatResourceProxy.ResStr("Empty"))
                        Else
                            info.GroupText = String.Format("{2}: {0} - {1}", ValCopy, SatResourceProxy.ResStr("No Desc"), col.GetCaption)
                        End If
                    ElseIf TypeOf (sourceInfoList) Is IList AndAlso sourceInfoList.Count > 0 AndAlso TypeOf sourceInfoList(0) Is IInfo Then
                        Dim flag As Boolean = False
                        ' The search is linear and stops at the first matching Code. The
                        ' comparison is case-sensitive, and trailing spaces are trimmed from the
                        ' group value only.
                        For Each itm As IInfo In sourceInfoList
                            If itm.Code.Equals(val.TrimEnd) Then
                                info.GroupText = String.Format("{2}: {0} - {1}", ValCopy, itm.Description, col.GetCaption)
                                flag = True
                                Exit For
                            End If
                        Next
                        If Not flag Then
                            If String.IsNullOrEmpty(ValCopy) Then
                                info.GroupText = String.Format("{0}: {1}", col.GetCaption, SatResourceProxy.ResStr("Empty"))
                            Else
                                info.GroupText = String.Format("{2}: {0} - {1}", ValCopy, SatResourceProxy.ResStr("No Desc"), col.GetCaption)
                            End If
                        End If
                    Else
                        ' Any other source object is asked for GetDescription with the trimmed
                        ' value. A Nothing result becomes an empty description, giving text such
                        ' as Branch: B01 - .
                        info.GroupText = String.Format("{2}: {0} - {1}", ValCopy, DNz(velvatixMethodCaller.CallMethodIfImplemented(sourceInfoList, "GetDescription", ValCopy), String.Empty), col.GetCaption)
                    End If
                End If
            Catch ex As Exception
                TextLogger.Log(ex)
            End Try
        End Sub
        ''' <summary>
        ''' Cache of styled font variants. RowStyle runs for every painted row, so it reuses one
        ''' Font per family, size and style instead of creating a new one each time. Entries are not
        ''' removed anywhere in this module, and the cached fonts are shared, so receivers must not
        ''' dispose them.
        ''' </summary>
        Private ReadOnly _rowFonts As New Dictionary(Of Tuple(Of String, Single, FontStyle), Font)
        Private Function GetRowFont(baseFont As Font, style As FontStyle) As Font
            ' The key leaves out unit and character set, so base fonts that differ only in those
            ' share one cached font.
            Dim key = Tuple.Create(baseFont.FontFamily.Name, baseFont.Size, style)
            Dim f As Font = Nothing
            If Not _rowFonts.TryGetValue(key, f) Then
                f = New Font(baseFont.FontFamily, baseFont.Size, style)
                _rowFonts.Add(key, f)
            End If
            Return f
        End Function
        ''' <summary>
        ''' Colours data rows by the kind of bound object. The checks run in sequence, and a later
        ''' one can overwrite the ForeColor set by an earlier one. Colours come from the common skin
        ''' of the default look-and-feel. Any exception is swallowed so painting continues.
        ''' </summary>
        Public Sub GridView1_RowStyle(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs)
            Dim View As DevExpress.XtraGrid.Views.Grid.GridView = CType(sender, DevExpress.XtraGrid.Views.Grid.GridView)

            ' Group rows have negative handles and keep their default look.
            If e.RowHandle >= 0 Then
                Dim col = View.GetRow(e.RowHandle)
                Try
                    Dim cSkin As DevExpress.Skins.Skin = DevExpress.Skins.CommonSkins.GetSkin(DevExpress.LookAndFeel.UserLookAndFeel.Default)
                    ' isNew and isDirty are called late-bound on the row object once the interface
                    ' check has passed.
                    If TypeOf (col) Is Csla.Core.IEditableBusinessObject AndAlso (col.isNew OrElse col.isDirty) Then
                        e.Appearance.ForeColor = cSkin.Colors("HighlightAlternate")
                        ' HighPriority makes this row appearance take precedence over
                        ' lower-priority appearance settings such as column cell appearances.
                        e.HighPriority = True
                    End If
                    ' Locked rows get both disabled colours, replacing the dirty-row ForeColor
                    ' when an object is both.
                    If TypeOf (col) Is ILockable AndAlso CType(col, ILockable).isLocked Then
                        e.Appearance.BackColor = cSkin.Colors("DisabledControl")
                        e.Appearance.ForeColor = cSkin.Colors("DisabledText")
                        e.HighPriority = True
                    End If
                    ' Only one of IInfoStatus, LQ or WBIInfo is applied, in that order of checks.
                    If TypeOf (col) Is IInfoStatus Then
                        Select Case CType(col, IInfoStatus).Status
                            ' Critical and Locked statuses both bold the font through the cache
                            ' and differ only in colour; other statuses leave the row as styled so
                            ' far.
                            Case Info_Status.Critical
                                Dim critColor As Color = cSkin.Colors("Warning")
                                Dim normFont = e.Appearance.GetFont
                                e.Appearance.Font = GetRowFont(normFont, FontStyle.Bold)
                                e.Appearance.ForeColor = critColor
                            Case Info_Status.Locked
                                Dim lockColor As Color = cSkin.Colors("DisabledText")
                                Dim normFont = e.Appearance.GetFont
                                e.Appearance.Font = GetRowFont(normFont, FontStyle.Bold)
                                e.Appearance.ForeColor = lockColor
                        End Select
                    ElseIf TypeOf col Is LQ Then
                        Select Case DirectCast(col, LQ).Allocation
                            ' Allocation C is struck out and italic in the Critical colour, A and
                            ' P are only recoloured, and other values keep the current look.
                            Case "C"
                                'exec, auth, pend, discontinued
                                Dim critColor As Color = cSkin.Colors("Critical")
                                Dim normFont = e.Appearance.GetFont
                                e.Appearance.Font = GetRowFont(normFont, FontStyle.Strikeout Or FontStyle.Italic)
                                e.Appearance.ForeColor = critColor
                            Case "A", "P"
                                'exec, auth, pend, discontinued
                                Dim infoColor As Color = cSkin.Colors("InfoText")
                                e.Appearance.ForeColor = infoColor
                        End Select
                    ElseIf TypeOf col Is velvatix.BO.PCM.WBIInfo Then
                        Select Case DirectCast(col, WBIInfo).Level
                            ' Only level 0 items are marked, in bold with the Critical colour.
                            Case 0
                                Dim lockColor As Color = cSkin.Colors("Critical")
                                Dim normFont = e.Appearance.GetFont
                                e.Appearance.Font = GetRowFont(normFont, FontStyle.Bold)
                                e.Appearance.ForeColor = lockColor
                        End Select
                    End If
                Catch ex As Exception
                End Try
            End If
        End Sub
        ''' <summary>
        ''' Switches to check-box row selection with a 30 pixel selector column and select-all boxes
        ''' in the header and group rows, so GetSelectedDataItems can return several rows.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Sub ShowSelectColumn(ByRef GridView1 As DevExpress.XtraGrid.Views.Grid.GridView)
            GridView1.OptionsSelection.MultiSelect = True
            GridView1.OptionsSelection.MultiSelectMode = DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode.CheckBoxRowSelect
            GridView1.OptionsSelection.ShowCheckBoxSelectorInColumnHeader = DefaultBoolean.True
            GridView1.OptionsSelection.ShowCheckBoxSelectorInGroupRow = DefaultBoolean.True
            GridView1.OptionsSelection.CheckBoxSelectorColumnWidth = 30
        End Sub
        ''' <summary>
        ''' Reverts ShowSelectColumn to single cell selection without header or group check boxes;
        ''' the selector width is left as it was set.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Sub HideSelectColumn(ByRef GridView1 As DevExpress.XtraGrid.Views.Grid.GridView)
            GridView1.OptionsSelection.MultiSelect = False
            GridView1.OptionsSelection.MultiSelectMode = DevExpress.XtraGrid.Views.Grid.GridMultiSelectMode.CellSelect
            GridView1.OptionsSelection.ShowCheckBoxSelectorInColumnHeader = DefaultBoolean.False
            GridView1.OptionsSelection.ShowCheckBoxSelectorInGroupRow = DefaultBoolean.False
        End Sub

        ''' <summary>
        ''' Extends DevExpress menus. A column header gets a Format submenu plus top-level print,
        ''' properties and unmerge items, and a band header gets band fixing, print and properties.
        ''' Every added item comes from CreateCustomMenuItem or CreateCustomMenuItem_Band and is
        ''' handled in OnCustomMenu_Clicked.
        ''' </summary>
        Public Sub GridView_PopupMenuShowing(sender As Object, e As DevExpress.XtraGrid.Views.Grid.PopupMenuShowingEventArgs)
            If e.MenuType = GridMenuType.Column Then
                Dim C_Menu As GridViewColumnMenu = CType(e.Menu, GridViewColumnMenu)
                If C_Menu.Column IsNot Nothing Then
                    ' The submenu caption joins the translated Format text with the raw field
                    ' name; for example, a column Amount gives Format:Amount.
                    Dim subMenuFormat = New DXSubMenuItem("ColumnFormat")
                    subMenuFormat.Caption = String.Format("{0}:{1}", SatResourceProxy.ResStr("Format"), C_Menu.Column.FieldName)
                    subMenuFormat.BeginGroup = True
                    C_Menu.Items.Add(subMenuFormat)

                    Dim miBackColor = CreateCustomMenuItem("BackColor", C_Menu.Column, FixedStyle.None)
                    miBackColor.Image = ResourceProxy.GetImg("BackColor")
                    subMenuFormat.Items.Add(miBackColor)

                    Dim miForColor = CreateCustomMenuItem("Color", C_Menu.Column, FixedStyle.None)
                    miForColor.Image = ResourceProxy.GetImg("Color")
                    subMenuFormat.Items.Add(miForColor)

                    ' Only an explicit False offers MergeColumn; True and Default both offer
                    ' UnMergeColumn.
                    If C_Menu.Column.OptionsColumn.AllowMerge = DefaultBoolean.False Then
                        Dim miMerge = CreateCustomMenuItem("MergeColumn", C_Menu.Column, FixedStyle.None)
                        miMerge.Image = ResourceProxy.GetImg("miniMerge")
                        subMenuFormat.Items.Add(miMerge)
                    Else
                        Dim miUnMerge = CreateCustomMenuItem("UnMergeColumn", C_Menu.Column, FixedStyle.None)
                        miUnMerge.Image = ResourceProxy.GetImg("miniUnMerge")
                        subMenuFormat.Items.Add(miUnMerge)
                    End If


                    Dim miLeft As DXMenuItem = CreateCustomMenuItem("Left", C_Menu.Column, FixedStyle.None)
                    miLeft.BeginGroup = True
                    miLeft.Image = ResourceProxy.GetImg("Left")
                    subMenuFormat.Items.Add(miLeft)

                    Dim miRight As DXMenuItem = CreateCustomMenuItem("Right", C_Menu.Column, FixedStyle.None)
                    miRight.Image = ResourceProxy.GetImg("Right")
                    subMenuFormat.Items.Add(miRight)

                    Dim miCenter As DXMenuItem = CreateCustomMenuItem("Center", C_Menu.Column, FixedStyle.None)
                    miCenter.Image = ResourceProxy.GetImg("Center")
                    subMenuFormat.Items.Add(miCenter)

                    Dim miWrap As DXMenuItem = CreateCustomMenuItem("Wrap", C_Menu.Column, FixedStyle.None)
                    miWrap.Image = ResourceProxy.GetImg("Wrap")
                    subMenuFormat.Items.Add(miWrap)

                    Dim miNumber As DXMenuItem = CreateCustomMenuItem("Number", C_Menu.Column, FixedStyle.None)
                    miNumber.Image = ResourceProxy.GetImg("btnValue")
                    miNumber.Caption = SatResourceProxy.ResStr("Number")
                    miNumber.BeginGroup = True
                    subMenuFormat.Items.Add(miNumber)

                    Dim miNumberR As DXMenuItem = CreateCustomMenuItem("NumberReverse", C_Menu.Column, FixedStyle.None)
                    miNumberR.Image = ResourceProxy.GetImg("btnValue")
                    miNumberR.Caption = SatResourceProxy.ResStr("Number Reverse")
                    subMenuFormat.Items.Add(miNumberR)

                    ' Column fixing is left out for banded views, where fixing is offered per band
                    ' instead.
                    If TypeOf e.HitInfo IsNot DevExpress.XtraGrid.Views.BandedGrid.ViewInfo.BandedGridHitInfo Then
                        AddSubmenu_Fixedcolumn(subMenuFormat, C_Menu.Column)
                    End If
                    ' These four helpers add an item only when the column has no editor yet and
                    ' its type name matches. For example, a Boolean column offers CheckEdit, and a
                    ' String column offers both ImageColumn and ImageListColumn.
                    AddSubmenu_CustomCheckEdit(subMenuFormat, C_Menu.Column)
                    AddSubmenu_GraphicEdit(subMenuFormat, C_Menu.Column)
                    AddSubmenu_ImageComboEdit(subMenuFormat, C_Menu.Column)
                    AddSubmenu_ProgressBar(subMenuFormat, C_Menu.Column)


                    Dim miCFormat = CreateCustomMenuItem("ConditionalFormat", C_Menu.Column, FixedStyle.None)
                    miCFormat.Image = ResourceProxy.GetImg("CellType")
                    subMenuFormat.Items.Add(miCFormat)


                    Dim miPrint = CreateCustomMenuItem("QuickPrint", C_Menu.Column, FixedStyle.None)
                    miPrint.Image = ResourceProxy.GetImg("miniPrint")
                    C_Menu.Items.Add(miPrint)

                    Dim miPropCol As DXMenuItem = CreateCustomMenuItem("ColumnProperties", C_Menu.Column, FixedStyle.None)
                    miPropCol.BeginGroup = True
                    miPropCol.Image = ResourceProxy.GetImg("Properties")
                    miPropCol.Caption = String.Format("{0}:{1}", SatResourceProxy.ResStr("Column"), C_Menu.Column.FieldName)
                    C_Menu.Items.Add(miPropCol)

                    ' UnMerge acts on the whole view, unlike UnMergeColumn in the submenu.
                    Dim miUnMergeAll = CreateCustomMenuItem("UnMerge", C_Menu.Column, FixedStyle.None)
                    miUnMergeAll.Image = ResourceProxy.GetImg("miniUnMerge")
                    C_Menu.Items.Add(miUnMergeAll)

                    Dim miProp = CreateCustomMenuItem("Properties", C_Menu.Column, FixedStyle.None)
                    miProp.Image = ResourceProxy.GetImg("Properties")
                    C_Menu.Items.Add(miProp)

                ElseIf TypeOf e.HitInfo Is DevExpress.XtraGrid.Views.BandedGrid.ViewInfo.BandedGridHitInfo Then
                    ' Reached only when the menu has no column and the hit is on a banded view; a
                    ' hit outside any band leaves the menu unchanged.
                    Dim b_Menu As DevExpress.XtraGrid.Views.BandedGrid.ViewInfo.BandedGridHitInfo = DirectCast(e.HitInfo, DevExpress.XtraGrid.Views.BandedGrid.ViewInfo.BandedGridHitInfo)
                    If b_Menu.Band Is Nothing Then
                        Exit Sub
                    End If

                    Dim subMenuFormat = New DXSubMenuItem("ColumnFormat")
                    subMenuFormat.Caption = String.Format("{0}:{1}", SatResourceProxy.ResStr("Format"), b_Menu.Band.Caption)
                    subMenuFormat.BeginGroup = True
                    C_Menu.Items.Add(subMenuFormat)

                    AddSubmenu_FixedBand(subMenuFormat, b_Menu.Band)

                    Dim miPrint = CreateCustomMenuItem_Band("QuickPrint", b_Menu.Band, FixedStyle.None)
                    miPrint.Image = ResourceProxy.GetImg("miniPrint")
                    C_Menu.Items.Add(miPrint)

                    Dim miPropCol As DXMenuItem = CreateCustomMenuItem_Band("BandProperties", b_Menu.Band, FixedStyle.None)
                    miPropCol.BeginGroup = True
                    miPropCol.Image = ResourceProxy.GetImg("Properties")
                    miPropCol.Caption = String.Format("{0}:{1}", SatResourceProxy.ResStr("Band"), b_Menu.Band.Caption)
                    C_Menu.Items.Add(miPropCol)

                    Dim miProp = CreateCustomMenuItem("Properties", C_Menu.Column, FixedStyle.None)
                    miProp.Image = ResourceProxy.GetImg("Properties")
                    C_Menu.Items.Add(miProp)

                End If
            Else
                ' A data-cell menu is handed to the nearest GridGadget, or else BandGridGadget,
                ' around the grid. A click on the empty area below the rows asks the nearest
                ' UCGadget to show its context menu at the hit point.
                If e.HitInfo.InRowCell Then
                    Dim pGridParent As GridGadget = FormControlExtrension.GetParent(Of GridGadget)(e.HitInfo.View.GridControl)
                    If pGridParent IsNot Nothing Then
                        pGridParent.AddCellMenu(e)
                    Else
                        Dim pBandGridParent As BandGridGadget = FormControlExtrension.GetParent(Of BandGridGadget)(e.HitInfo.View.GridControl)
                        If pBandGridParent IsNot Nothing Then
                            pBandGridParent.AddCellMenu(e)
                        End If
                    End If
                ElseIf e.HitInfo.HitTest = DevExpress.XtraGrid.Views.Grid.ViewInfo.GridHitTest.EmptyRow Then
                    Dim pGridParent As UCGadget = FormControlExtrension.GetParent(Of UCGadget)(e.HitInfo.View.GridControl)
                    If pGridParent IsNot Nothing Then
                        pGridParent.AddContextMenu(CType(e.HitInfo, BaseHitInfo).HitPoint)
                    End If
                End If
            End If
        End Sub
#Region "Menu Creation"
        ''' <summary>
        ''' Offers only moves that change something: FixedLeft unless already fixed left, FixedRight
        ''' unless already fixed right, UnFixed unless not fixed. A band fixed left therefore shows
        ''' FixedRight and UnFixed.
        ''' </summary>
        Private Sub AddSubmenu_FixedBand(parentMenu As DXSubMenuItem, col As DevExpress.XtraGrid.Views.BandedGrid.GridBand)
            If col.Fixed <> FixedStyle.Left Then
                Dim miFixedLeft = CreateCustomMenuItem_Band("FixedLeft", col, FixedStyle.None)
                miFixedLeft.Image = Localization.ResImg_DX("Alignment/AlignVerticalLeft", 16)
                parentMenu.Items.Add(miFixedLeft)
            End If
            If col.Fixed <> FixedStyle.Right Then
                Dim miFixedRight = CreateCustomMenuItem_Band("FixedRight", col, FixedStyle.None)
                miFixedRight.Image = Localization.ResImg_DX("Alignment/AlignVerticalRight", 16)
                parentMenu.Items.Add(miFixedRight)
            End If
            If col.Fixed <> FixedStyle.None Then
                Dim miUnFixed = CreateCustomMenuItem_Band("UnFixed", col, FixedStyle.None)
                miUnFixed.Image = Localization.ResImg_DX("Alignment/AlignVerticalCenter", 16)
                parentMenu.Items.Add(miUnFixed)
            End If
        End Sub

        ''' <summary>
        ''' Column version of the band submenu, with the same rule for which of FixedLeft,
        ''' FixedRight and UnFixed appear.
        ''' </summary>
        Private Sub AddSubmenu_Fixedcolumn(parentMenu As DXSubMenuItem, col As DevExpress.XtraGrid.Columns.GridColumn)
            If col.Fixed <> FixedStyle.Left Then
                Dim miFixedLeft = CreateCustomMenuItem("FixedLeft", col, FixedStyle.None)
                miFixedLeft.Image = Localization.ResImg_DX("Alignment/AlignVerticalLeft", 16)
                parentMenu.Items.Add(miFixedLeft)
            End If
            If col.Fixed <> FixedStyle.Right Then
                Dim miFixedRight = CreateCustomMenuItem("FixedRight", col, FixedStyle.None)
                miFixedRight.Image = Localization.ResImg_DX("Alignment/AlignVerticalRight", 16)
                parentMenu.Items.Add(miFixedRight)
            End If
            If col.Fixed <> FixedStyle.None Then
                Dim miUnFixed = CreateCustomMenuItem("UnFixed", col, FixedStyle.None)
                miUnFixed.Image = Localization.ResImg_DX("Alignment/AlignVerticalCenter", 16)
                parentMenu.Items.Add(miUnFixed)
            End If
        End Sub
        Private Sub AddSubmenu_CustomCheckEdit(parentMenu As DXSubMenuItem, col As GridColumn)
            ' The column type name is matched as text against the pattern, so System.Boolean
            ' qualifies; the click handler repeats the same test before acting.
            If col.ColumnEdit Is Nothing AndAlso col.ColumnType.ToString.MatchesRegExp("Boolean", True) Then
                Dim miCheck = CreateCustomMenuItem("CheckEdit", col, FixedStyle.None)
                miCheck.Image = ResourceProxy.GetImg("miniDone")
                parentMenu.Items.Add(miCheck)
            End If
        End Sub
        Private Sub AddSubmenu_GraphicEdit(parentMenu As DXSubMenuItem, col As GridColumn)
            If col.ColumnEdit Is Nothing AndAlso col.ColumnType.ToString.MatchesRegExp("String", True) Then
                Dim miImage = CreateCustomMenuItem("ImageColumn", col, FixedStyle.None)
                miImage.Image = ResourceProxy.GetImg("miniHome")
                parentMenu.Items.Add(miImage)
            End If
        End Sub
        Private Sub AddSubmenu_ImageComboEdit(parentMenu As DXSubMenuItem, col As GridColumn)
            ' String and Integer type names qualify here, so a string column can take either this
            ' editor or the graphics editor.
            If col.ColumnEdit Is Nothing AndAlso col.ColumnType.ToString.MatchesRegExp("String|Integer", True) Then
                Dim miCombo = CreateCustomMenuItem("ImageListColumn", col, FixedStyle.None)
                miCombo.Image = ResourceProxy.GetImg("miniGreen")
                parentMenu.Items.Add(miCombo)
            End If
        End Sub
        Private Sub AddSubmenu_ProgressBar(parentMenu As DXSubMenuItem, col As GridColumn)
            ' Numeric type names qualify by pattern, for example System.Double or System.Decimal.
            If col.ColumnEdit Is Nothing AndAlso col.ColumnType.ToString.MatchesRegExp("Double|Decimal|Numeric|Float|Integer", True) Then
                Dim miProgress = CreateCustomMenuItem("ProgressColumn", col, FixedStyle.None)
                miProgress.Image = ResourceProxy.GetImg("miniProgress")
                parentMenu.Items.Add(miProgress)
            End If
        End Sub
#End Region

#Region "Menu Click_Handler"
        ''' <summary>
        ''' The item Name is both the resource key for its caption and the command key that
        ''' OnCustomMenu_Clicked switches on, so both sides must use the same text. The Tag carries
        ''' the column so the shared handler knows its target.
        ''' </summary>
        Private Function CreateCustomMenuItem(Name As String, column As GridColumn, style As FixedStyle) As DXMenuItem
            CreateCustomMenuItem = New DXMenuItem(SatResourceProxy.ResStr(Name)) With {.Tag = New Tuple(Of String, Object)(Name, column)}
            AddHandler CreateCustomMenuItem.Click, AddressOf OnCustomMenu_Clicked
            Return CreateCustomMenuItem
        End Function
        ''' <summary>
        ''' Band variant of CreateCustomMenuItem, with the same naming rule and the band as target.
        ''' </summary>
        Private Function CreateCustomMenuItem_Band(Name As String, band As GridBand, style As FixedStyle) As DXMenuItem
            CreateCustomMenuItem_Band = New DXMenuItem(SatResourceProxy.ResStr(Name)) With {.Tag = New Tuple(Of String, Object)(Name, band)}
            AddHandler CreateCustomMenuItem_Band.Click, AddressOf OnCustomMenu_Clicked
            Return CreateCustomMenuItem_Band
        End Function
        ''' <summary>
        ''' Single handler for every custom item. It reads the command and target tuple from Tag and
        ''' runs column commands for a GridColumn target or band commands for a GridBand target. An
        ''' item without a Tag does nothing. Any exception is logged and shown to the user.
        ''' </summary>
        Private Sub OnCustomMenu_Clicked(ByVal sender As Object, ByVal e As EventArgs)
            Try
                Dim miClick As DXMenuItem = CType(sender, DXMenuItem)
                ' Tag is an Object converted to the tuple at run time; a Tag of another type
                ' raises an error that ends in the Catch.
                Dim miInfo As Tuple(Of String, Object) = miClick.Tag
                If miInfo Is Nothing Then
                    Exit Sub
                End If

                Dim mName As String = miInfo.Item1
                Dim col1 As GridColumn = TryCast(miInfo.Item2, GridColumn)
                If col1 IsNot Nothing Then
                    Select Case mName
                        Case "QuickPrint"
                            Dim pc As GridControl = col1.View.GridControl
                            pc.PrintControl("")
                        Case "BackColor"
                            Using BackgroundColorPicker As New ColorDialog
                                If BackgroundColorPicker.ShowDialog() = Windows.Forms.DialogResult.OK Then
                                    col1.AppearanceCell.BackColor = BackgroundColorPicker.Color
                                End If
                            End Using
                        ' Turns view-level merging off and pins columns still at Default to False.
                        ' Columns explicitly set to True keep that value, so MergeColumn later
                        ' merges them again.
                        Case "UnMerge"
                            Dim pg As DevExpress.XtraGrid.Views.Grid.GridView = TryCast(col1.View, DevExpress.XtraGrid.Views.Grid.GridView)
                            If pg IsNot Nothing Then
                                pg.OptionsView.AllowCellMerge = False

                                For Each col As GridColumn In pg.Columns
                                    If col.OptionsColumn.AllowMerge = DefaultBoolean.Default Then
                                        col.OptionsColumn.AllowMerge = DefaultBoolean.False
                                    End If
                                Next
                            End If
                        ' Both the view switch and the column flag are set, so this column merges
                        ' even when view merging was off.
                        Case "MergeColumn"
                            Dim pg As DevExpress.XtraGrid.Views.Grid.GridView = TryCast(col1.View, DevExpress.XtraGrid.Views.Grid.GridView)
                            If pg IsNot Nothing Then
                                pg.OptionsView.AllowCellMerge = True
                            End If
                            col1.OptionsColumn.AllowMerge = DefaultBoolean.True
                        Case "UnMergeColumn"
                            col1.OptionsColumn.AllowMerge = DefaultBoolean.False

                        Case "Color"
                            Using ForegroundColorPicker As New ColorDialog
                                If ForegroundColorPicker.ShowDialog() = Windows.Forms.DialogResult.OK Then
                                    col1.AppearanceCell.ForeColor = ForegroundColorPicker.Color
                                End If
                            End Using

                        Case "Properties"
                            PropertiesDialog.ShowPropertiesOf(col1.View, "Properties")

                        Case "ConditionalFormat"
                            Using colCFormatOpt As New ConditionsEditor(col1, col1.View.GridControl.FindForm)
                                colCFormatOpt.ShowDialog()
                            End Using

                        ' Repeats the menu's condition, so the click does nothing if the column
                        ' gained an editor in the meantime. The editor is added to the control's
                        ' RepositoryItems before it is assigned to the column.
                        Case "CheckEdit"
                            If col1.ColumnEdit Is Nothing AndAlso col1.ColumnType.ToString.MatchesRegExp("Boolean", True) Then
                                Dim CheckEditor As New DevExpress.XtraEditors.Repository.RepositoryItemCheckEdit
                                CheckEditor.CheckStyle = 16
                                CheckEditor.PictureChecked = ResourceProxy.GetImg("miniDone")
                                CheckEditor.PictureUnchecked = ResourceProxy.GetImg("miniCancel")
                                col1.View.GridControl.RepositoryItems.Add(CheckEditor)
                                col1.ColumnEdit = CheckEditor
                            End If
                        Case "ProgressColumn"
                            If col1.ColumnEdit Is Nothing AndAlso col1.ColumnType.ToString.MatchesRegExp("Double|Decimal|Numeric|Float|Integer", True) Then
                                Dim colProgress As New DevExpress.XtraEditors.Repository.RepositoryItemProgressBar()
                                colProgress.ShowTitle = True
                                colProgress.PercentView = True
                                colProgress.ProgressKind = DevExpress.XtraEditors.Controls.ProgressKind.Horizontal
                                colProgress.ProgressViewStyle = DevExpress.XtraEditors.Controls.ProgressViewStyle.Solid
                                col1.View.GridControl.RepositoryItems.Add(colProgress)
                                col1.ColumnEdit = colProgress
                            End If
                        ' Creates an image combo for the column, seeds it as described below, and
                        ' opens the item collection in the property dialog for the user to finish.
                        Case "ImageListColumn"
                            If col1.ColumnEdit Is Nothing AndAlso col1.ColumnType.ToString.MatchesRegExp("String|Integer", True) Then
                                Dim ImageCombo As New DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox
                                ImageCombo.SmallImages = velvatixImageList.GetStatusImageList(col1.FieldName)
                                col1.View.GridControl.RepositoryItems.Add(ImageCombo)
                                col1.ColumnEdit = ImageCombo

                                Dim pv As DevExpress.XtraGrid.Views.Grid.GridView = TryCast(col1.View.GridControl.MainView, DevExpress.XtraGrid.Views.Grid.GridView)
                                ' When the main view has fewer than 1000 rows, handles 0 to
                                ' RowCount-1 are read from it, which is not necessarily col1.View.
                                ' Each distinct value becomes one item with its translated text as
                                ' description, so values A, B, A give two items.
                                If pv IsNot Nothing AndAlso pv.RowCount < 1000 Then
                                    Dim comboNames As New List(Of String)

                                    For i As Integer = 0 To pv.RowCount - 1
                                        Dim myitm As String = DNz(pv.GetRowCellValue(i, col1), String.Empty)
                                        If Not comboNames.Contains(myitm) Then
                                            comboNames.Add(myitm)
                                            ImageCombo.Items.Add(New DevExpress.XtraEditors.Controls.ImageComboBoxItem(SatResourceProxy.ResStr(myitm), myitm))
                                        End If
                                    Next
                                End If
                                PropertiesDialog.ShowPropertiesOf(ImageCombo.Items, "Properties")

                            End If
                        ' A graphics editor needs variable row heights, so RowAutoHeight is turned
                        ' on for the main view before the editor's properties are shown.
                        Case "ImageColumn"
                            If col1.ColumnEdit Is Nothing AndAlso col1.ColumnType.ToString.MatchesRegExp("String", True) Then
                                Dim GEditor As New velvatix.UI.Controls.riGraphicsEdit
                                col1.View.GridControl.RepositoryItems.Add(GEditor)
                                col1.ColumnEdit = GEditor

                                Dim pv As DevExpress.XtraGrid.Views.Grid.GridView = TryCast(col1.View.GridControl.MainView, DevExpress.XtraGrid.Views.Grid.GridView)
                                If pv IsNot Nothing Then
                                    pv.OptionsView.RowAutoHeight = True
                                End If
                                PropertiesDialog.ShowPropertiesOf(GEditor, "Properties")
                            End If
                        ' Three-section format, positive;negative;zero: 1234.5 shows 1,234.5,
                        ' -1234.5 shows -1,234.5 and 0 shows -. Every digit is #, so 0.5 shows .5.
                        ' The summary uses the same pattern.
                        Case "Number"
                            col1.DisplayFormat.FormatString = "#,###.##;-#,###.##;-"
                            col1.DisplayFormat.FormatType = FormatType.Custom
                            col1.SummaryItem.DisplayFormat = "{0:#,###.##;-#,###.##;-}"
                            If col1.ColumnEdit IsNot Nothing Then
                                Dim riText = TryCast(col1.ColumnEdit, DevExpress.XtraEditors.Repository.RepositoryItemTextEdit)
                                If riText IsNot Nothing Then

                                    ' A text editor also gets a numeric mask so edits accept
                                    ' numbers; other editor types are left alone.
                                    riText.Mask.MaskType = Mask.MaskType.Numeric
                                End If
                            End If

                        ' Signs are swapped for display: 1234.5 shows -1,234.5, -1234.5 shows
                        ' 1,234.5 and 0 shows -. Only formatting changes; the stored values keep
                        ' their sign.
                        Case "NumberReverse"
                            col1.DisplayFormat.FormatString = "-#,###.##;#,###.##;-"
                            col1.DisplayFormat.FormatType = FormatType.Custom
                            col1.SummaryItem.DisplayFormat = "{0:-#,###.##;#,###.##;-}"
                            If col1.ColumnEdit IsNot Nothing Then
                                Dim riText = TryCast(col1.ColumnEdit, DevExpress.XtraEditors.Repository.RepositoryItemTextEdit)
                                If riText IsNot Nothing Then

                                    riText.Mask.MaskType = Mask.MaskType.Numeric
                                End If
                            End If
                        Case "ColumnProperties"
                            PropertiesDialog.ShowPropertiesOf(col1, "Properties")
                        Case "Left", "Near"
                            col1.AppearanceCell.TextOptions.HAlignment = HorzAlignment.Near
                        Case "Far", "Right"
                            col1.AppearanceCell.TextOptions.HAlignment = HorzAlignment.Far
                        Case "Center"
                            col1.AppearanceCell.TextOptions.HAlignment = HorzAlignment.Center
                        ' Toggles wrapping. With no editor, a memo editor is added and the main
                        ' view gets RowAutoHeight. With a memo editor, the column goes back to its
                        ' default editor, and RowAutoHeight is not turned off again. Columns with
                        ' any other editor are unchanged.
                        Case "Wrap"
                            If col1.ColumnEdit Is Nothing Then
                                Dim tc = col1.View.GridControl
                                Dim colBinary As New DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit
                                tc.RepositoryItems.Add(colBinary)
                                col1.ColumnEdit = colBinary
                                Dim pv As DevExpress.XtraGrid.Views.Grid.GridView = CType(tc.MainView, DevExpress.XtraGrid.Views.Grid.GridView)
                                If pv IsNot Nothing Then
                                    pv.OptionsView.RowAutoHeight = True
                                End If
                            Else
                                If TypeOf (col1.ColumnEdit) Is DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit Then
                                    col1.ColumnEdit = Nothing
                                End If
                            End If
                        ' Fixes every column whose VisibleIndex is at or left of the clicked one;
                        ' clicking index 2 fixes indexes 0, 1 and 2. Hidden columns have index -1
                        ' and also receive Left. Auto width is turned off so the fixed and
                        ' scrolling parts keep their widths.
                        Case "FixedLeft"
                            Dim pv As DevExpress.XtraGrid.Views.Grid.GridView = CType(col1.View.GridControl.MainView, DevExpress.XtraGrid.Views.Grid.GridView)
                            For Each pc As GridColumn In pv.Columns
                                If pc.VisibleIndex <= col1.VisibleIndex Then pc.Fixed = FixedStyle.Left
                            Next
                            pv.OptionsView.ColumnAutoWidth = False
                        Case "FixedRight"
                            Dim pv As DevExpress.XtraGrid.Views.Grid.GridView = CType(col1.View.GridControl.MainView, DevExpress.XtraGrid.Views.Grid.GridView)
                            For Each pc As GridColumn In pv.Columns
                                If pc.VisibleIndex >= col1.VisibleIndex Then pc.Fixed = FixedStyle.Right
                            Next
                            pv.OptionsView.ColumnAutoWidth = False
                        ' Clears fixing over the same side range the clicked column was fixed
                        ' with; a column that is not fixed changes nothing.
                        Case "UnFixed"
                            Dim pv As DevExpress.XtraGrid.Views.Grid.GridView = CType(col1.View.GridControl.MainView, DevExpress.XtraGrid.Views.Grid.GridView)
                            If col1.Fixed = FixedStyle.Left Then
                                For Each pc As GridColumn In pv.Columns
                                    If pc.VisibleIndex <= col1.VisibleIndex Then pc.Fixed = FixedStyle.None
                                Next
                            ElseIf col1.Fixed = FixedStyle.Right Then
                                For Each pc As GridColumn In pv.Columns
                                    If pc.VisibleIndex >= col1.VisibleIndex Then pc.Fixed = FixedStyle.None
                                Next
                            End If
                    End Select
                Else
                    ' Band commands fix the band as a whole; UnFixed clears the band regardless of
                    ' its side.
                    Dim bc1 As GridBand = TryCast(miInfo.Item2, GridBand)
                    If bc1 IsNot Nothing Then
                        Select Case mName
                            Case "QuickPrint"
                                Dim pc As GridControl = bc1.View.GridControl
                                pc.PrintControl(pc.Name)
                            Case "FixedLeft"
                                bc1.Fixed = FixedStyle.Left
                                bc1.View.OptionsView.ColumnAutoWidth = False
                            Case "FixedRight"
                                bc1.Fixed = FixedStyle.Right
                                bc1.View.OptionsView.ColumnAutoWidth = False
                            Case "UnFixed"
                                bc1.Fixed = FixedStyle.None
                            Case "BandProperties"
                                PropertiesDialog.ShowPropertiesOf(bc1, "Properties")
                        End Select
                    End If
                End If
            Catch ex As Exception

                TextLogger.Log(ex)
                MsgBox.ShowError(ex)
            End Try
        End Sub
#End Region

#End Region

        ''' <summary>
        ''' Reverses the add, delete and edit restrictions that Decorate_As_UCSheet sets. Edits go
        ''' through the in-grid edit form rather than in-cell editing.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Sub UCSheet_InsertDelete(ByVal GridView1 As DevExpress.XtraGrid.Views.Grid.GridView)

            GridView1.OptionsBehavior.AllowAddRows = DefaultBoolean.True
            GridView1.OptionsBehavior.AllowDeleteRows = DefaultBoolean.True
            GridView1.OptionsBehavior.Editable = True

            GridView1.OptionsBehavior.EditingMode = GridEditingMode.EditForm
        End Sub
        ''' <summary>
        ''' Creates and shows a split view only once; a grid that is already split is left as it is,
        ''' and a null grid is ignored.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Sub SplitVertial(grid As GridControl)
            If grid Is Nothing Then Exit Sub

            If Not grid.IsSplitGrid Then
                Dim splc As GridSplitContainer = grid.CreateSplitContainer()
                splc.Horizontal = True
                splc.ShowSplitView()
            End If
        End Sub
        ''' <summary>
        ''' Same guard as SplitVertial, with the container's Horizontal flag set False. Column auto
        ''' width on the main grid view is turned off even when the grid was already split.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Sub SplitHorizontal(grid As GridControl)
            If grid Is Nothing Then Exit Sub

            If Not grid.IsSplitGrid Then
                Dim splc As GridSplitContainer = grid.CreateSplitContainer()
                splc.Horizontal = False
                splc.ShowSplitView()
            End If
            Dim pv As DevExpress.XtraGrid.Views.Grid.GridView = TryCast(grid.MainView, DevExpress.XtraGrid.Views.Grid.GridView)
            If pv IsNot Nothing Then
                pv.OptionsView.ColumnAutoWidth = False
            End If
        End Sub


        ''' <summary>
        ''' Returns the focused row object when it is of type T, otherwise Nothing, which is the
        ''' default of T. A focused object of another type also yields Nothing.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Function GetCurrentDataItem(Of T)(pView As DevExpress.XtraGrid.Views.Grid.GridView) As T
            Dim vItem = pView.GetFocusedRow()

            If vItem IsNot Nothing AndAlso TypeOf (vItem) Is T Then
                Return CType(vItem, T)
            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' Returns the selected rows of type T, skipping negative handles such as group rows. If
        ''' none qualifies, it falls back to the focused row, so single-selection mode still gives a
        ''' one-item list. The list is empty only when neither source yields a T.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Function GetSelectedDataItems(Of T)(pView As DevExpress.XtraGrid.Views.Grid.GridView) As List(Of T)

            Dim returnList = New List(Of T)

            Dim selRows = pView.GetSelectedRows
            Dim rowIndex As Integer
            Dim vItm As Object

            For Each rowIndex In selRows
                If (rowIndex >= 0) Then
                    vItm = pView.GetRow(rowIndex)
                    If vItm IsNot Nothing AndAlso TypeOf (vItm) Is T Then
                        returnList.Add(CType(vItm, T))
                    End If
                End If
            Next

            If returnList.Count = 0 Then
                Dim pIt = GetCurrentDataItem(Of T)(pView)
                If pIt IsNot Nothing Then
                    returnList.Add(pIt)
                End If
            End If

            Return returnList
        End Function

        ''' <summary>
        ''' LayoutView counterpart of the GridView version, with the same type test applied to the
        ''' focused card.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Function GetCurrentDataItem(Of T)(pView As DevExpress.XtraGrid.Views.Layout.LayoutView) As T
            Dim vItem = pView.GetFocusedRow()

            If vItem IsNot Nothing AndAlso TypeOf (vItem) Is T Then
                Return CType(vItem, T)
            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' Same selection-then-focus fallback as the GridView version, applied to a LayoutView.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Function GetSelectedDataItems(Of T)(pView As DevExpress.XtraGrid.Views.Layout.LayoutView) As List(Of T)

            Dim returnList = New List(Of T)

            Dim selRows = pView.GetSelectedRows
            Dim rowIndex As Integer
            Dim vItm As Object

            For Each rowIndex In selRows
                If (rowIndex >= 0) Then
                    vItm = pView.GetRow(rowIndex)
                    If vItm IsNot Nothing AndAlso TypeOf (vItm) Is T Then
                        returnList.Add(CType(vItm, T))
                    End If
                End If
            Next

            If returnList.Count = 0 Then
                Dim pIt = GetCurrentDataItem(Of T)(pView)
                If pIt IsNot Nothing Then
                    returnList.Add(pIt)
                End If
            End If


            Return returnList
        End Function
    End Module
End Namespace
