<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DocExplorer
    Inherits DevExpress.XtraBars.Ribbon.RibbonForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim GalleryItem1 As DevExpress.XtraBars.Ribbon.GalleryItem = New DevExpress.XtraBars.Ribbon.GalleryItem()
        Dim GalleryItem2 As DevExpress.XtraBars.Ribbon.GalleryItem = New DevExpress.XtraBars.Ribbon.GalleryItem()
        Dim GalleryItem3 As DevExpress.XtraBars.Ribbon.GalleryItem = New DevExpress.XtraBars.Ribbon.GalleryItem()
        Dim GalleryItem4 As DevExpress.XtraBars.Ribbon.GalleryItem = New DevExpress.XtraBars.Ribbon.GalleryItem()
        Dim GalleryItem5 As DevExpress.XtraBars.Ribbon.GalleryItem = New DevExpress.XtraBars.Ribbon.GalleryItem()
        Dim GalleryItem6 As DevExpress.XtraBars.Ribbon.GalleryItem = New DevExpress.XtraBars.Ribbon.GalleryItem()
        Dim GalleryItem7 As DevExpress.XtraBars.Ribbon.GalleryItem = New DevExpress.XtraBars.Ribbon.GalleryItem()
        Dim GalleryItemGroup1 As DevExpress.XtraBars.Ribbon.GalleryItemGroup = New DevExpress.XtraBars.Ribbon.GalleryItemGroup()
        Dim SkinPaddingEdges1 As DevExpress.Skins.SkinPaddingEdges = New DevExpress.Skins.SkinPaddingEdges()
        Dim SkinPaddingEdges2 As DevExpress.Skins.SkinPaddingEdges = New DevExpress.Skins.SkinPaddingEdges()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DocExplorer))
        Dim SuperToolTip1 As DevExpress.Utils.SuperToolTip = New DevExpress.Utils.SuperToolTip()
        Dim ToolTipItem1 As DevExpress.Utils.ToolTipItem = New DevExpress.Utils.ToolTipItem()
        Me.RibbonControl = New DevExpress.XtraBars.Ribbon.RibbonControl()
        Me.imgs = New DevExpress.Utils.ImageCollection(Me.components)
        Me.ButtonItemHelp = New DevExpress.XtraBars.BarButtonItem()
        Me.ButtonItemNavigationPane = New DevExpress.XtraBars.BarSubItem()
        Me.ButtonCheckItemNavigationPane = New DevExpress.XtraBars.BarCheckItem()
        Me.ButtonCheckItemShowFavorites = New DevExpress.XtraBars.BarCheckItem()
        Me.ButtonCheckItemShowLibraries = New DevExpress.XtraBars.BarCheckItem()
        Me.ButtonItemItemCheckBoxes = New DevExpress.XtraBars.BarCheckItem()
        Me.ButtonItemFileNameExtensions = New DevExpress.XtraBars.BarCheckItem()
        Me.ButtonItemHiddenItems = New DevExpress.XtraBars.BarCheckItem()
        Me.btnHideSelectedItems = New DevExpress.XtraBars.BarButtonItem()
        Me.ButtonItemCopy = New DevExpress.XtraBars.BarButtonItem()
        Me.ButtonItemPaste = New DevExpress.XtraBars.BarButtonItem()
        Me.ButtonItemOutBox = New DevExpress.XtraBars.BarSubItem()
        Me.ButtonItemDocumentsServer = New DevExpress.XtraBars.BarButtonItem()
        Me.ButtonItemMail = New DevExpress.XtraBars.BarButtonItem()
        Me.ButtonItemSync = New DevExpress.XtraBars.BarButtonItem()
        Me.ButtonItemSharedFolder = New DevExpress.XtraBars.BarButtonItem()
        Me.ButtonItemChooseLocation = New DevExpress.XtraBars.BarButtonItem()
        Me.ButtonItemInbox = New DevExpress.XtraBars.BarSubItem()
        Me.ButtonItemNewItem = New DevExpress.XtraBars.BarSubItem()
        Me.BarButtonFolder = New DevExpress.XtraBars.BarButtonItem()
        Me.ButtonItemNewExcel = New DevExpress.XtraBars.BarButtonItem()
        Me.ButtonItemNewWordFile = New DevExpress.XtraBars.BarButtonItem()
        Me.ButtonItemNewReviewNote = New DevExpress.XtraBars.BarButtonItem()
        Me.ButtonItemNewTickMarkTemplate = New DevExpress.XtraBars.BarButtonItem()
        Me.ButtonItemNewFax = New DevExpress.XtraBars.BarButtonItem()
        Me.ButtonItemLetter = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonMemo = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonPowerPointPresentation = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonMoreTemplate = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonImportFiles = New DevExpress.XtraBars.BarButtonItem()
        Me.ButtonItemEdit = New DevExpress.XtraBars.BarButtonItem()
        Me.ButtonItemPreparerSignOff = New DevExpress.XtraBars.BarButtonItem()
        Me.btnSelectNone = New DevExpress.XtraBars.BarButtonItem()
        Me.ButtonItemAttention = New DevExpress.XtraBars.BarButtonItem()
        Me.ButtonItemPropertiesFolder = New DevExpress.XtraBars.BarButtonItem()
        Me.ButtonItemRemoveProperties = New DevExpress.XtraBars.BarButtonItem()
        Me.ButtonItemDelete = New DevExpress.XtraBars.BarButtonItem()
        Me.ButtonItemRecycle = New DevExpress.XtraBars.BarButtonItem()
        Me.ButtonItemPermanentlyDelete = New DevExpress.XtraBars.BarButtonItem()
        Me.ButtonItemShowRecycleConfirmation = New DevExpress.XtraBars.BarCheckItem()
        Me.ButtonItemProperties = New DevExpress.XtraBars.BarButtonItem()
        Me.ButtonItemNewShortcut = New DevExpress.XtraBars.BarButtonItem()
        Me.btnOpen = New DevExpress.XtraBars.BarButtonItem()
        Me.ButtonItemOptions = New DevExpress.XtraBars.BarButtonItem()
        Me.ButtonItemChangeFilderOptions = New DevExpress.XtraBars.BarButtonItem()
        Me.rgbiViewStyle = New DevExpress.XtraBars.RibbonGalleryBarItem()
        Me.ContextItemOpen = New DevExpress.XtraBars.BarButtonItem()
        Me.ContextItemCut = New DevExpress.XtraBars.BarButtonItem()
        Me.ContextItemCopy = New DevExpress.XtraBars.BarButtonItem()
        Me.ContextItemPaste = New DevExpress.XtraBars.BarButtonItem()
        Me.ContextItemDelete = New DevExpress.XtraBars.BarButtonItem()
        Me.ContextItemRename = New DevExpress.XtraBars.BarButtonItem()
        Me.ContextItemProperties = New DevExpress.XtraBars.BarButtonItem()
        Me.NewDocFromFolder = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonOpenningDocuments = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem1 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem2 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem3 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonExpandAll = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonCollapseAll = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonCloseAuditFile = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem4 = New DevExpress.XtraBars.BarButtonItem()
        Me.PageHome = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.PageGroupClipboard = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.PageGroupOrganize = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.PageGroupSelect = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.RibbonPageGroup2 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.RibbonPageView = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.TreeList1 = New DevExpress.XtraTreeList.TreeList()
        Me.colDocRef = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.colDocumentName = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.colPreparer = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.colReviewer = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.colOpenNotes = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.colClosedNotes = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.colAttentionFlag = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.colDocType = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.colStatus = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.colSystemFileId = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.DocEntryBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.ButtonItemNewFolder = New DevExpress.XtraBars.BarButtonItem()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgs, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.TreeList1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DocEntryBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Images = Me.imgs
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.RibbonControl.ExpandCollapseItem, Me.ButtonItemHelp, Me.ButtonItemNavigationPane, Me.ButtonItemItemCheckBoxes, Me.ButtonItemFileNameExtensions, Me.ButtonItemHiddenItems, Me.btnHideSelectedItems, Me.ButtonCheckItemNavigationPane, Me.ButtonItemCopy, Me.ButtonItemPaste, Me.ButtonItemOutBox, Me.ButtonItemInbox, Me.ButtonItemNewItem, Me.ButtonItemEdit, Me.ButtonItemPreparerSignOff, Me.btnSelectNone, Me.ButtonItemAttention, Me.ButtonItemPropertiesFolder, Me.ButtonItemRemoveProperties, Me.ButtonItemDelete, Me.ButtonItemRecycle, Me.ButtonItemPermanentlyDelete, Me.ButtonItemShowRecycleConfirmation, Me.ButtonItemProperties, Me.ButtonItemDocumentsServer, Me.ButtonItemMail, Me.ButtonItemSync, Me.ButtonItemSharedFolder, Me.ButtonItemChooseLocation, Me.ButtonCheckItemShowFavorites, Me.ButtonCheckItemShowLibraries, Me.ButtonItemNewShortcut, Me.ButtonItemNewExcel, Me.ButtonItemNewWordFile, Me.ButtonItemNewReviewNote, Me.ButtonItemNewTickMarkTemplate, Me.ButtonItemNewFax, Me.ButtonItemLetter, Me.btnOpen, Me.ButtonItemOptions, Me.ButtonItemChangeFilderOptions, Me.rgbiViewStyle, Me.ContextItemOpen, Me.ContextItemCut, Me.ContextItemCopy, Me.ContextItemPaste, Me.ContextItemDelete, Me.ContextItemRename, Me.ContextItemProperties, Me.NewDocFromFolder, Me.BarButtonOpenningDocuments, Me.BarButtonItem1, Me.BarButtonItem2, Me.BarButtonItem3, Me.BarButtonExpandAll, Me.BarButtonCollapseAll, Me.BarButtonCloseAuditFile, Me.BarButtonMemo, Me.BarButtonFolder, Me.BarButtonPowerPointPresentation, Me.BarButtonMoreTemplate, Me.BarButtonItem4, Me.BarButtonImportFiles})
        Me.RibbonControl.Location = New System.Drawing.Point(0, 0)
        Me.RibbonControl.MaxItemId = 15
        Me.RibbonControl.Name = "RibbonControl"
        Me.RibbonControl.OptionsTouch.ShowTouchUISelectorInQAT = True
        Me.RibbonControl.PageHeaderItemLinks.Add(Me.ButtonItemHelp)
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.PageHome, Me.RibbonPageView})
        Me.RibbonControl.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonControlStyle.Office2013
        Me.RibbonControl.ShowApplicationButton = DevExpress.Utils.DefaultBoolean.[False]
        Me.RibbonControl.Size = New System.Drawing.Size(834, 144)
        Me.RibbonControl.Toolbar.ItemLinks.Add(Me.ButtonItemPropertiesFolder)
        '
        'imgs
        '
        Me.imgs.ImageStream = CType(resources.GetObject("imgs.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.imgs.Images.SetKeyName(0, "open_16x16.png")
        Me.imgs.Images.SetKeyName(1, "downHovered_16x16.png")
        Me.imgs.Images.SetKeyName(2, "downNormal_16x16.png")
        Me.imgs.Images.SetKeyName(3, "downPressed_16x16.png")
        '
        'ButtonItemHelp
        '
        Me.ButtonItemHelp.Caption = "Help"
        Me.ButtonItemHelp.Id = 15
        Me.ButtonItemHelp.Name = "ButtonItemHelp"
        '
        'ButtonItemNavigationPane
        '
        Me.ButtonItemNavigationPane.Caption = "Navigation pane"
        Me.ButtonItemNavigationPane.Glyph = My.Resources.Resources.NavigationPaneLarge
        Me.ButtonItemNavigationPane.Id = 16
        Me.ButtonItemNavigationPane.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.ButtonCheckItemNavigationPane), New DevExpress.XtraBars.LinkPersistInfo(Me.ButtonCheckItemShowFavorites, True), New DevExpress.XtraBars.LinkPersistInfo(Me.ButtonCheckItemShowLibraries)})
        Me.ButtonItemNavigationPane.Name = "ButtonItemNavigationPane"
        Me.ButtonItemNavigationPane.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        '
        'ButtonCheckItemNavigationPane
        '
        Me.ButtonCheckItemNavigationPane.Caption = "Navigation pane"
        Me.ButtonCheckItemNavigationPane.Checked = True
        Me.ButtonCheckItemNavigationPane.Id = 37
        Me.ButtonCheckItemNavigationPane.Name = "ButtonCheckItemNavigationPane"
        '
        'ButtonCheckItemShowFavorites
        '
        Me.ButtonCheckItemShowFavorites.Caption = "Show favorites"
        Me.ButtonCheckItemShowFavorites.Checked = True
        Me.ButtonCheckItemShowFavorites.Id = 118
        Me.ButtonCheckItemShowFavorites.Name = "ButtonCheckItemShowFavorites"
        '
        'ButtonCheckItemShowLibraries
        '
        Me.ButtonCheckItemShowLibraries.Caption = "Show libraries"
        Me.ButtonCheckItemShowLibraries.Checked = True
        Me.ButtonCheckItemShowLibraries.Id = 119
        Me.ButtonCheckItemShowLibraries.Name = "ButtonCheckItemShowLibraries"
        '
        'ButtonItemItemCheckBoxes
        '
        Me.ButtonItemItemCheckBoxes.Caption = "Item check boxes"
        Me.ButtonItemItemCheckBoxes.CheckBoxVisibility = DevExpress.XtraBars.CheckBoxVisibility.BeforeText
        Me.ButtonItemItemCheckBoxes.Id = 26
        Me.ButtonItemItemCheckBoxes.Name = "ButtonItemItemCheckBoxes"
        '
        'ButtonItemFileNameExtensions
        '
        Me.ButtonItemFileNameExtensions.Caption = "File name extensions"
        Me.ButtonItemFileNameExtensions.CheckBoxVisibility = DevExpress.XtraBars.CheckBoxVisibility.BeforeText
        Me.ButtonItemFileNameExtensions.Id = 27
        Me.ButtonItemFileNameExtensions.Name = "ButtonItemFileNameExtensions"
        '
        'ButtonItemHiddenItems
        '
        Me.ButtonItemHiddenItems.Caption = "Hidden items"
        Me.ButtonItemHiddenItems.CheckBoxVisibility = DevExpress.XtraBars.CheckBoxVisibility.BeforeText
        Me.ButtonItemHiddenItems.Id = 28
        Me.ButtonItemHiddenItems.Name = "ButtonItemHiddenItems"
        '
        'btnHideSelectedItems
        '
        Me.btnHideSelectedItems.Caption = "Hide selected items"
        Me.btnHideSelectedItems.Glyph = My.Resources.Resources.HideSelectedItemsLarge
        Me.btnHideSelectedItems.Id = 29
        Me.btnHideSelectedItems.Name = "btnHideSelectedItems"
        Me.btnHideSelectedItems.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        '
        'ButtonItemCopy
        '
        Me.ButtonItemCopy.Caption = "Copy"
        Me.ButtonItemCopy.Glyph = My.Resources.Resources.CopyLarge
        Me.ButtonItemCopy.Id = 38
        Me.ButtonItemCopy.Name = "ButtonItemCopy"
        Me.ButtonItemCopy.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        ToolTipItem1.Text = "The command is not implemented"
        SuperToolTip1.Items.Add(ToolTipItem1)
        Me.ButtonItemCopy.SuperTip = SuperToolTip1
        '
        'ButtonItemPaste
        '
        Me.ButtonItemPaste.Caption = "Paste"
        Me.ButtonItemPaste.Glyph = My.Resources.Resources.PasteLarge
        Me.ButtonItemPaste.Id = 39
        Me.ButtonItemPaste.Name = "ButtonItemPaste"
        Me.ButtonItemPaste.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        '
        'ButtonItemOutBox
        '
        Me.ButtonItemOutBox.Caption = "Outbox"
        Me.ButtonItemOutBox.Glyph = My.Resources.Resources.MoveToLarge
        Me.ButtonItemOutBox.Id = 43
        Me.ButtonItemOutBox.LargeGlyph = My.Resources.Resources.boxupload32
        Me.ButtonItemOutBox.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.ButtonItemDocumentsServer), New DevExpress.XtraBars.LinkPersistInfo(Me.ButtonItemMail), New DevExpress.XtraBars.LinkPersistInfo(Me.ButtonItemSync), New DevExpress.XtraBars.LinkPersistInfo(Me.ButtonItemSharedFolder), New DevExpress.XtraBars.LinkPersistInfo(Me.ButtonItemChooseLocation, True)})
        Me.ButtonItemOutBox.Name = "ButtonItemOutBox"
        Me.ButtonItemOutBox.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        '
        'ButtonItemDocumentsServer
        '
        Me.ButtonItemDocumentsServer.Caption = "Documents Server"
        Me.ButtonItemDocumentsServer.Id = 106
        Me.ButtonItemDocumentsServer.Name = "ButtonItemDocumentsServer"
        '
        'ButtonItemMail
        '
        Me.ButtonItemMail.Caption = "Mail"
        Me.ButtonItemMail.Id = 107
        Me.ButtonItemMail.Name = "ButtonItemMail"
        '
        'ButtonItemSync
        '
        Me.ButtonItemSync.Caption = "Bittorent Sync"
        Me.ButtonItemSync.Id = 108
        Me.ButtonItemSync.Name = "ButtonItemSync"
        '
        'ButtonItemSharedFolder
        '
        Me.ButtonItemSharedFolder.Caption = "Local Shared Folder"
        Me.ButtonItemSharedFolder.Id = 109
        Me.ButtonItemSharedFolder.Name = "ButtonItemSharedFolder"
        '
        'ButtonItemChooseLocation
        '
        Me.ButtonItemChooseLocation.Caption = "Choose location..."
        Me.ButtonItemChooseLocation.Id = 110
        Me.ButtonItemChooseLocation.Name = "ButtonItemChooseLocation"
        '
        'ButtonItemInbox
        '
        Me.ButtonItemInbox.Caption = "Inbox"
        Me.ButtonItemInbox.Glyph = My.Resources.Resources.CopyToLarge
        Me.ButtonItemInbox.Id = 44
        Me.ButtonItemInbox.LargeGlyph = My.Resources.Resources.boxdownload32
        Me.ButtonItemInbox.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.ButtonItemDocumentsServer), New DevExpress.XtraBars.LinkPersistInfo(Me.ButtonItemMail), New DevExpress.XtraBars.LinkPersistInfo(Me.ButtonItemSync), New DevExpress.XtraBars.LinkPersistInfo(Me.ButtonItemSharedFolder), New DevExpress.XtraBars.LinkPersistInfo(Me.ButtonItemChooseLocation, True)})
        Me.ButtonItemInbox.Name = "ButtonItemInbox"
        Me.ButtonItemInbox.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        '
        'ButtonItemNewItem
        '
        Me.ButtonItemNewItem.Caption = "New item"
        Me.ButtonItemNewItem.Glyph = CType(resources.GetObject("ButtonItemNewItem.Glyph"), System.Drawing.Image)
        Me.ButtonItemNewItem.Id = 48
        Me.ButtonItemNewItem.LargeGlyph = CType(resources.GetObject("ButtonItemNewItem.LargeGlyph"), System.Drawing.Image)
        Me.ButtonItemNewItem.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonFolder), New DevExpress.XtraBars.LinkPersistInfo(Me.ButtonItemNewExcel), New DevExpress.XtraBars.LinkPersistInfo(Me.ButtonItemNewWordFile), New DevExpress.XtraBars.LinkPersistInfo(Me.ButtonItemNewReviewNote), New DevExpress.XtraBars.LinkPersistInfo(Me.ButtonItemNewTickMarkTemplate), New DevExpress.XtraBars.LinkPersistInfo(Me.ButtonItemNewFax, True), New DevExpress.XtraBars.LinkPersistInfo(Me.ButtonItemLetter), New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonMemo), New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonPowerPointPresentation, True), New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonMoreTemplate), New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonImportFiles, True)})
        Me.ButtonItemNewItem.Name = "ButtonItemNewItem"
        '
        'BarButtonFolder
        '
        Me.BarButtonFolder.Caption = "Folder"
        Me.BarButtonFolder.Glyph = My.Resources.Resources.open_32x32
        Me.BarButtonFolder.Id = 10
        Me.BarButtonFolder.Name = "BarButtonFolder"
        '
        'ButtonItemNewExcel
        '
        Me.ButtonItemNewExcel.Caption = "Blank Excel File"
        Me.ButtonItemNewExcel.Glyph = My.Resources.Resources.exporttoxls_32x32
        Me.ButtonItemNewExcel.Id = 121
        Me.ButtonItemNewExcel.ImageIndex = 0
        Me.ButtonItemNewExcel.Name = "ButtonItemNewExcel"
        '
        'ButtonItemNewWordFile
        '
        Me.ButtonItemNewWordFile.Caption = "Blank Word File "
        Me.ButtonItemNewWordFile.Glyph = My.Resources.Resources.exporttodoc_32x32
        Me.ButtonItemNewWordFile.Id = 122
        Me.ButtonItemNewWordFile.Name = "ButtonItemNewWordFile"
        '
        'ButtonItemNewReviewNote
        '
        Me.ButtonItemNewReviewNote.Caption = "Review Note Template"
        Me.ButtonItemNewReviewNote.Glyph = My.Resources.Resources.exporttortf_32x32
        Me.ButtonItemNewReviewNote.Id = 123
        Me.ButtonItemNewReviewNote.Name = "ButtonItemNewReviewNote"
        '
        'ButtonItemNewTickMarkTemplate
        '
        Me.ButtonItemNewTickMarkTemplate.Caption = "Tick Mark Template"
        Me.ButtonItemNewTickMarkTemplate.Glyph = My.Resources.Resources.exporttoxls_32x32
        Me.ButtonItemNewTickMarkTemplate.Id = 124
        Me.ButtonItemNewTickMarkTemplate.Name = "ButtonItemNewTickMarkTemplate"
        '
        'ButtonItemNewFax
        '
        Me.ButtonItemNewFax.Caption = "Fax"
        Me.ButtonItemNewFax.Glyph = My.Resources.Resources.exporttoxps_32x32
        Me.ButtonItemNewFax.Id = 125
        Me.ButtonItemNewFax.Name = "ButtonItemNewFax"
        '
        'ButtonItemLetter
        '
        Me.ButtonItemLetter.Caption = "Letter"
        Me.ButtonItemLetter.Glyph = My.Resources.Resources.send_32x32
        Me.ButtonItemLetter.Id = 126
        Me.ButtonItemLetter.Name = "ButtonItemLetter"
        '
        'BarButtonMemo
        '
        Me.BarButtonMemo.Caption = "Memo"
        Me.BarButtonMemo.Glyph = My.Resources.Resources.paste_32x32
        Me.BarButtonMemo.Id = 9
        Me.BarButtonMemo.Name = "BarButtonMemo"
        '
        'BarButtonPowerPointPresentation
        '
        Me.BarButtonPowerPointPresentation.Caption = "PowerPoint Presentation"
        Me.BarButtonPowerPointPresentation.Glyph = My.Resources.Resources.video_32x32
        Me.BarButtonPowerPointPresentation.Id = 11
        Me.BarButtonPowerPointPresentation.Name = "BarButtonPowerPointPresentation"
        '
        'BarButtonMoreTemplate
        '
        Me.BarButtonMoreTemplate.Caption = "More Template"
        Me.BarButtonMoreTemplate.Glyph = My.Resources.Resources.feeds_32x32
        Me.BarButtonMoreTemplate.Id = 12
        Me.BarButtonMoreTemplate.Name = "BarButtonMoreTemplate"
        '
        'BarButtonImportFiles
        '
        Me.BarButtonImportFiles.Caption = "Import Files"
        Me.BarButtonImportFiles.Glyph = My.Resources.Resources.loadfrom_32x32
        Me.BarButtonImportFiles.Id = 14
        Me.BarButtonImportFiles.Name = "BarButtonImportFiles"
        '
        'ButtonItemEdit
        '
        Me.ButtonItemEdit.Caption = "Edit"
        Me.ButtonItemEdit.Glyph = My.Resources.Resources.EditSmall
        Me.ButtonItemEdit.Id = 52
        Me.ButtonItemEdit.Name = "ButtonItemEdit"
        '
        'ButtonItemPreparerSignOff
        '
        Me.ButtonItemPreparerSignOff.Caption = "Preparer SignOff"
        Me.ButtonItemPreparerSignOff.Glyph = CType(resources.GetObject("ButtonItemPreparerSignOff.Glyph"), System.Drawing.Image)
        Me.ButtonItemPreparerSignOff.Id = 54
        Me.ButtonItemPreparerSignOff.LargeGlyph = CType(resources.GetObject("ButtonItemPreparerSignOff.LargeGlyph"), System.Drawing.Image)
        Me.ButtonItemPreparerSignOff.Name = "ButtonItemPreparerSignOff"
        Me.ButtonItemPreparerSignOff.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithText
        '
        'btnSelectNone
        '
        Me.btnSelectNone.Caption = "Reviewer SignOff"
        Me.btnSelectNone.Glyph = CType(resources.GetObject("btnSelectNone.Glyph"), System.Drawing.Image)
        Me.btnSelectNone.Id = 55
        Me.btnSelectNone.LargeGlyph = CType(resources.GetObject("btnSelectNone.LargeGlyph"), System.Drawing.Image)
        Me.btnSelectNone.Name = "btnSelectNone"
        Me.btnSelectNone.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithText
        '
        'ButtonItemAttention
        '
        Me.ButtonItemAttention.Caption = "Attention Flag"
        Me.ButtonItemAttention.Glyph = CType(resources.GetObject("ButtonItemAttention.Glyph"), System.Drawing.Image)
        Me.ButtonItemAttention.Id = 56
        Me.ButtonItemAttention.LargeGlyph = CType(resources.GetObject("ButtonItemAttention.LargeGlyph"), System.Drawing.Image)
        Me.ButtonItemAttention.Name = "ButtonItemAttention"
        Me.ButtonItemAttention.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithText
        '
        'ButtonItemPropertiesFolder
        '
        Me.ButtonItemPropertiesFolder.Caption = "Properties"
        Me.ButtonItemPropertiesFolder.Id = 97
        Me.ButtonItemPropertiesFolder.Name = "ButtonItemPropertiesFolder"
        '
        'ButtonItemRemoveProperties
        '
        Me.ButtonItemRemoveProperties.Caption = "Remove properties"
        Me.ButtonItemRemoveProperties.Enabled = False
        Me.ButtonItemRemoveProperties.Id = 98
        Me.ButtonItemRemoveProperties.Name = "ButtonItemRemoveProperties"
        '
        'ButtonItemDelete
        '
        Me.ButtonItemDelete.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.DropDown
        Me.ButtonItemDelete.Caption = "Delete"
        Me.ButtonItemDelete.Glyph = My.Resources.Resources.DeleteLarge
        Me.ButtonItemDelete.Id = 99
        Me.ButtonItemDelete.Name = "ButtonItemDelete"
        Me.ButtonItemDelete.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        '
        'ButtonItemRecycle
        '
        Me.ButtonItemRecycle.Caption = "Recycle"
        Me.ButtonItemRecycle.Id = 100
        Me.ButtonItemRecycle.Name = "ButtonItemRecycle"
        '
        'ButtonItemPermanentlyDelete
        '
        Me.ButtonItemPermanentlyDelete.Caption = "Peramnently delete"
        Me.ButtonItemPermanentlyDelete.Id = 101
        Me.ButtonItemPermanentlyDelete.Name = "ButtonItemPermanentlyDelete"
        '
        'ButtonItemShowRecycleConfirmation
        '
        Me.ButtonItemShowRecycleConfirmation.Caption = "Show recycle confirmation"
        Me.ButtonItemShowRecycleConfirmation.Id = 103
        Me.ButtonItemShowRecycleConfirmation.Name = "ButtonItemShowRecycleConfirmation"
        '
        'ButtonItemProperties
        '
        Me.ButtonItemProperties.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.DropDown
        Me.ButtonItemProperties.Caption = "Properties"
        Me.ButtonItemProperties.Glyph = My.Resources.Resources.PropertiesLarge
        Me.ButtonItemProperties.Id = 104
        Me.ButtonItemProperties.Name = "ButtonItemProperties"
        Me.ButtonItemProperties.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        '
        'ButtonItemNewShortcut
        '
        Me.ButtonItemNewShortcut.Caption = "Shortcut"
        Me.ButtonItemNewShortcut.Id = 120
        Me.ButtonItemNewShortcut.Name = "ButtonItemNewShortcut"
        '
        'btnOpen
        '
        Me.btnOpen.Caption = "Open"
        Me.btnOpen.Enabled = False
        Me.btnOpen.Glyph = My.Resources.Resources.OpenSmall
        Me.btnOpen.Id = 134
        Me.btnOpen.Name = "btnOpen"
        '
        'ButtonItemOptions
        '
        Me.ButtonItemOptions.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.DropDown
        Me.ButtonItemOptions.Caption = "Options"
        Me.ButtonItemOptions.Glyph = My.Resources.Resources.OptionsLarge
        Me.ButtonItemOptions.Id = 135
        Me.ButtonItemOptions.Name = "ButtonItemOptions"
        Me.ButtonItemOptions.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        '
        'ButtonItemChangeFilderOptions
        '
        Me.ButtonItemChangeFilderOptions.Caption = "Change folder and search options"
        Me.ButtonItemChangeFilderOptions.Id = 136
        Me.ButtonItemChangeFilderOptions.Name = "ButtonItemChangeFilderOptions"
        '
        'rgbiViewStyle
        '
        Me.rgbiViewStyle.Caption = "View"
        Me.rgbiViewStyle.Gallery.Appearance.ItemCaptionAppearance.Hovered.Options.UseFont = True
        Me.rgbiViewStyle.Gallery.Appearance.ItemCaptionAppearance.Hovered.Options.UseTextOptions = True
        Me.rgbiViewStyle.Gallery.Appearance.ItemCaptionAppearance.Hovered.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near
        Me.rgbiViewStyle.Gallery.Appearance.ItemCaptionAppearance.Hovered.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.rgbiViewStyle.Gallery.Appearance.ItemCaptionAppearance.Normal.Options.UseFont = True
        Me.rgbiViewStyle.Gallery.Appearance.ItemCaptionAppearance.Normal.Options.UseTextOptions = True
        Me.rgbiViewStyle.Gallery.Appearance.ItemCaptionAppearance.Normal.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near
        Me.rgbiViewStyle.Gallery.Appearance.ItemCaptionAppearance.Normal.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.rgbiViewStyle.Gallery.Appearance.ItemCaptionAppearance.Pressed.Options.UseFont = True
        Me.rgbiViewStyle.Gallery.Appearance.ItemCaptionAppearance.Pressed.Options.UseTextOptions = True
        Me.rgbiViewStyle.Gallery.Appearance.ItemCaptionAppearance.Pressed.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near
        Me.rgbiViewStyle.Gallery.Appearance.ItemCaptionAppearance.Pressed.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.rgbiViewStyle.Gallery.ColumnCount = 3
        Me.rgbiViewStyle.Gallery.DrawImageBackground = False
        GalleryItemGroup1.Caption = "ViewStyleGroup"
        GalleryItem1.Caption = "Extra large view"
        GalleryItem1.Image = My.Resources.Resources.ExtraLarge
        GalleryItem1.Tag = 1
        GalleryItem2.Caption = "Large icons"
        GalleryItem2.Image = My.Resources.Resources.Large
        GalleryItem2.Tag = 2
        GalleryItem3.Caption = "Medium icons"
        GalleryItem3.Image = My.Resources.Resources.Medium
        GalleryItem3.Tag = 3
        GalleryItem4.Caption = "Small icons"
        GalleryItem4.Image = My.Resources.Resources.Small
        GalleryItem4.Tag = 4
        GalleryItem5.Caption = "List"
        GalleryItem5.Image = My.Resources.Resources.List
        GalleryItem5.Tag = 6
        GalleryItem6.Caption = "Tiles"
        GalleryItem6.Image = My.Resources.Resources.Tiles
        GalleryItem6.Tag = 5
        GalleryItem7.Caption = "Content"
        GalleryItem7.Checked = True
        GalleryItem7.Image = My.Resources.Resources.Content
        GalleryItem7.Tag = 7
        GalleryItemGroup1.Items.AddRange(New DevExpress.XtraBars.Ribbon.GalleryItem() {GalleryItem1, GalleryItem2, GalleryItem3, GalleryItem4, GalleryItem5, GalleryItem6, GalleryItem7})
        Me.rgbiViewStyle.Gallery.Groups.AddRange(New DevExpress.XtraBars.Ribbon.GalleryItemGroup() {GalleryItemGroup1})
        Me.rgbiViewStyle.Gallery.ImageSize = New System.Drawing.Size(18, 18)
        Me.rgbiViewStyle.Gallery.ItemCheckMode = DevExpress.XtraBars.Ribbon.Gallery.ItemCheckMode.SingleRadio
        Me.rgbiViewStyle.Gallery.ItemImageLocation = DevExpress.Utils.Locations.Left
        SkinPaddingEdges1.Bottom = -3
        SkinPaddingEdges1.Top = -3
        Me.rgbiViewStyle.Gallery.ItemImagePadding = SkinPaddingEdges1
        SkinPaddingEdges2.Bottom = -1
        SkinPaddingEdges2.Top = -1
        Me.rgbiViewStyle.Gallery.ItemTextPadding = SkinPaddingEdges2
        Me.rgbiViewStyle.Gallery.ShowItemText = True
        Me.rgbiViewStyle.Id = 141
        Me.rgbiViewStyle.Name = "rgbiViewStyle"
        '
        'ContextItemOpen
        '
        Me.ContextItemOpen.Caption = "Open"
        Me.ContextItemOpen.Id = 151
        Me.ContextItemOpen.ItemAppearance.Disabled.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ContextItemOpen.ItemAppearance.Disabled.Options.UseFont = True
        Me.ContextItemOpen.ItemAppearance.Hovered.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ContextItemOpen.ItemAppearance.Hovered.Options.UseFont = True
        Me.ContextItemOpen.ItemAppearance.Normal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ContextItemOpen.ItemAppearance.Normal.Options.UseFont = True
        Me.ContextItemOpen.ItemAppearance.Pressed.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ContextItemOpen.ItemAppearance.Pressed.Options.UseFont = True
        Me.ContextItemOpen.Name = "ContextItemOpen"
        '
        'ContextItemCut
        '
        Me.ContextItemCut.Caption = "Cut"
        Me.ContextItemCut.Id = 158
        Me.ContextItemCut.Name = "ContextItemCut"
        '
        'ContextItemCopy
        '
        Me.ContextItemCopy.Caption = "Copy"
        Me.ContextItemCopy.Id = 159
        Me.ContextItemCopy.Name = "ContextItemCopy"
        '
        'ContextItemPaste
        '
        Me.ContextItemPaste.Caption = "Paste"
        Me.ContextItemPaste.Id = 160
        Me.ContextItemPaste.Name = "ContextItemPaste"
        '
        'ContextItemDelete
        '
        Me.ContextItemDelete.Caption = "Delete"
        Me.ContextItemDelete.Id = 162
        Me.ContextItemDelete.Name = "ContextItemDelete"
        '
        'ContextItemRename
        '
        Me.ContextItemRename.Caption = "Rename"
        Me.ContextItemRename.Id = 163
        Me.ContextItemRename.Name = "ContextItemRename"
        '
        'ContextItemProperties
        '
        Me.ContextItemProperties.Caption = "Properties"
        Me.ContextItemProperties.Id = 164
        Me.ContextItemProperties.Name = "ContextItemProperties"
        '
        'NewDocFromFolder
        '
        Me.NewDocFromFolder.Caption = "ReadFolder"
        Me.NewDocFromFolder.Glyph = CType(resources.GetObject("NewDocFromFolder.Glyph"), System.Drawing.Image)
        Me.NewDocFromFolder.Id = 1
        Me.NewDocFromFolder.LargeGlyph = CType(resources.GetObject("NewDocFromFolder.LargeGlyph"), System.Drawing.Image)
        Me.NewDocFromFolder.Name = "NewDocFromFolder"
        Me.NewDocFromFolder.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithText
        '
        'BarButtonOpenningDocuments
        '
        Me.BarButtonOpenningDocuments.Caption = "Openning Documents"
        Me.BarButtonOpenningDocuments.Glyph = CType(resources.GetObject("BarButtonOpenningDocuments.Glyph"), System.Drawing.Image)
        Me.BarButtonOpenningDocuments.Id = 2
        Me.BarButtonOpenningDocuments.LargeGlyph = CType(resources.GetObject("BarButtonOpenningDocuments.LargeGlyph"), System.Drawing.Image)
        Me.BarButtonOpenningDocuments.Name = "BarButtonOpenningDocuments"
        '
        'BarButtonItem1
        '
        Me.BarButtonItem1.Caption = "1st Level"
        Me.BarButtonItem1.Glyph = My.Resources.Resources.number_1
        Me.BarButtonItem1.Id = 3
        Me.BarButtonItem1.Name = "BarButtonItem1"
        '
        'BarButtonItem2
        '
        Me.BarButtonItem2.Caption = "2nd Level"
        Me.BarButtonItem2.Glyph = My.Resources.Resources.number_2
        Me.BarButtonItem2.Id = 4
        Me.BarButtonItem2.Name = "BarButtonItem2"
        '
        'BarButtonItem3
        '
        Me.BarButtonItem3.Caption = "3rd Level"
        Me.BarButtonItem3.Glyph = My.Resources.Resources.number_3
        Me.BarButtonItem3.Id = 5
        Me.BarButtonItem3.Name = "BarButtonItem3"
        '
        'BarButtonExpandAll
        '
        Me.BarButtonExpandAll.Caption = "Expand All"
        Me.BarButtonExpandAll.Glyph = CType(resources.GetObject("BarButtonExpandAll.Glyph"), System.Drawing.Image)
        Me.BarButtonExpandAll.Id = 6
        Me.BarButtonExpandAll.Name = "BarButtonExpandAll"
        Me.BarButtonExpandAll.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.Large
        '
        'BarButtonCollapseAll
        '
        Me.BarButtonCollapseAll.Caption = "Collapse All"
        Me.BarButtonCollapseAll.Glyph = CType(resources.GetObject("BarButtonCollapseAll.Glyph"), System.Drawing.Image)
        Me.BarButtonCollapseAll.Id = 7
        Me.BarButtonCollapseAll.LargeGlyph = CType(resources.GetObject("BarButtonCollapseAll.LargeGlyph"), System.Drawing.Image)
        Me.BarButtonCollapseAll.Name = "BarButtonCollapseAll"
        '
        'BarButtonCloseAuditFile
        '
        Me.BarButtonCloseAuditFile.Caption = "Close Audit File"
        Me.BarButtonCloseAuditFile.Glyph = CType(resources.GetObject("BarButtonCloseAuditFile.Glyph"), System.Drawing.Image)
        Me.BarButtonCloseAuditFile.Id = 8
        Me.BarButtonCloseAuditFile.LargeGlyph = CType(resources.GetObject("BarButtonCloseAuditFile.LargeGlyph"), System.Drawing.Image)
        Me.BarButtonCloseAuditFile.Name = "BarButtonCloseAuditFile"
        '
        'BarButtonItem4
        '
        Me.BarButtonItem4.Caption = "Sign Off"
        Me.BarButtonItem4.Glyph = My.Resources.Resources.pictureshapeoutlinecolor_16x16
        Me.BarButtonItem4.Id = 13
        Me.BarButtonItem4.LargeGlyph = My.Resources.Resources.pictureshapeoutlinecolor_32x32
        Me.BarButtonItem4.Name = "BarButtonItem4"
        '
        'PageHome
        '
        Me.PageHome.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.PageGroupClipboard, Me.PageGroupOrganize, Me.PageGroupSelect, Me.RibbonPageGroup2})
        Me.PageHome.Name = "PageHome"
        Me.PageHome.Text = "Home"
        '
        'PageGroupClipboard
        '
        Me.PageGroupClipboard.ItemLinks.Add(Me.ButtonItemNewItem)
        Me.PageGroupClipboard.ItemLinks.Add(Me.ButtonItemDelete)
        Me.PageGroupClipboard.ItemLinks.Add(Me.ButtonItemCopy)
        Me.PageGroupClipboard.ItemLinks.Add(Me.ButtonItemPaste)
        Me.PageGroupClipboard.ItemLinks.Add(Me.ButtonItemProperties)
        Me.PageGroupClipboard.Name = "PageGroupClipboard"
        Me.PageGroupClipboard.ShowCaptionButton = False
        Me.PageGroupClipboard.Text = "Documents"
        '
        'PageGroupOrganize
        '
        Me.PageGroupOrganize.ItemLinks.Add(Me.ButtonItemOutBox)
        Me.PageGroupOrganize.ItemLinks.Add(Me.ButtonItemInbox)
        Me.PageGroupOrganize.ItemLinks.Add(Me.BarButtonOpenningDocuments)
        Me.PageGroupOrganize.Name = "PageGroupOrganize"
        Me.PageGroupOrganize.ShowCaptionButton = False
        Me.PageGroupOrganize.Text = "Transfering"
        '
        'PageGroupSelect
        '
        Me.PageGroupSelect.ItemLinks.Add(Me.ButtonItemPreparerSignOff)
        Me.PageGroupSelect.ItemLinks.Add(Me.btnSelectNone)
        Me.PageGroupSelect.ItemLinks.Add(Me.ButtonItemAttention)
        Me.PageGroupSelect.ItemLinks.Add(Me.BarButtonItem4, True)
        Me.PageGroupSelect.Name = "PageGroupSelect"
        Me.PageGroupSelect.ShowCaptionButton = False
        Me.PageGroupSelect.Text = "Select"
        '
        'RibbonPageGroup2
        '
        Me.RibbonPageGroup2.ItemLinks.Add(Me.BarButtonCloseAuditFile)
        Me.RibbonPageGroup2.Name = "RibbonPageGroup2"
        Me.RibbonPageGroup2.Text = "End"
        '
        'RibbonPageView
        '
        Me.RibbonPageView.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup1})
        Me.RibbonPageView.Name = "RibbonPageView"
        Me.RibbonPageView.Text = "View"
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.ItemLinks.Add(Me.BarButtonItem1)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.BarButtonItem2)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.BarButtonItem3)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.BarButtonExpandAll)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.BarButtonCollapseAll)
        Me.RibbonPageGroup1.ItemLinks.Add(Me.ButtonItemItemCheckBoxes, True)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "Level"
        '
        'PanelControl1
        '
        Me.PanelControl1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.PanelControl1.Controls.Add(Me.TreeList1)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelControl1.Location = New System.Drawing.Point(0, 144)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Padding = New System.Windows.Forms.Padding(5)
        Me.PanelControl1.Size = New System.Drawing.Size(834, 429)
        Me.PanelControl1.TabIndex = 1
        '
        'TreeList1
        '
        Me.TreeList1.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.TreeList1.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.colDocRef, Me.colDocumentName, Me.colPreparer, Me.colReviewer, Me.colOpenNotes, Me.colClosedNotes, Me.colAttentionFlag, Me.colDocType, Me.colStatus, Me.colSystemFileId})
        Me.TreeList1.DataSource = Me.DocEntryBindingSource
        Me.TreeList1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeList1.KeyFieldName = "RowId"
        Me.TreeList1.Location = New System.Drawing.Point(5, 5)
        Me.TreeList1.Name = "TreeList1"
        Me.TreeList1.ParentFieldName = "ParentRowId"
        Me.TreeList1.RootValue = ""
        Me.TreeList1.Size = New System.Drawing.Size(824, 419)
        Me.TreeList1.TabIndex = 0
        '
        'colDocRef
        '
        Me.colDocRef.FieldName = "DocRef"
        Me.colDocRef.Name = "colDocRef"
        Me.colDocRef.Visible = True
        Me.colDocRef.VisibleIndex = 1
        Me.colDocRef.Width = 72
        '
        'colDocumentName
        '
        Me.colDocumentName.FieldName = "DocumentName"
        Me.colDocumentName.Name = "colDocumentName"
        Me.colDocumentName.Visible = True
        Me.colDocumentName.VisibleIndex = 0
        Me.colDocumentName.Width = 183
        '
        'colPreparer
        '
        Me.colPreparer.FieldName = "Preparer"
        Me.colPreparer.Name = "colPreparer"
        Me.colPreparer.OptionsColumn.AllowEdit = False
        Me.colPreparer.Visible = True
        Me.colPreparer.VisibleIndex = 2
        Me.colPreparer.Width = 73
        '
        'colReviewer
        '
        Me.colReviewer.FieldName = "Reviewer"
        Me.colReviewer.Name = "colReviewer"
        Me.colReviewer.OptionsColumn.AllowEdit = False
        Me.colReviewer.Visible = True
        Me.colReviewer.VisibleIndex = 3
        Me.colReviewer.Width = 74
        '
        'colOpenNotes
        '
        Me.colOpenNotes.FieldName = "OpenNotes"
        Me.colOpenNotes.Name = "colOpenNotes"
        Me.colOpenNotes.OptionsColumn.AllowEdit = False
        Me.colOpenNotes.Visible = True
        Me.colOpenNotes.VisibleIndex = 4
        Me.colOpenNotes.Width = 72
        '
        'colClosedNotes
        '
        Me.colClosedNotes.FieldName = "ClosedNotes"
        Me.colClosedNotes.Name = "colClosedNotes"
        Me.colClosedNotes.OptionsColumn.AllowEdit = False
        Me.colClosedNotes.Visible = True
        Me.colClosedNotes.VisibleIndex = 5
        Me.colClosedNotes.Width = 72
        '
        'colAttentionFlag
        '
        Me.colAttentionFlag.FieldName = "AttentionFlag"
        Me.colAttentionFlag.Name = "colAttentionFlag"
        Me.colAttentionFlag.OptionsColumn.AllowEdit = False
        Me.colAttentionFlag.Visible = True
        Me.colAttentionFlag.VisibleIndex = 6
        Me.colAttentionFlag.Width = 72
        '
        'colDocType
        '
        Me.colDocType.FieldName = "DocType"
        Me.colDocType.Name = "colDocType"
        Me.colDocType.OptionsColumn.AllowEdit = False
        Me.colDocType.Visible = True
        Me.colDocType.VisibleIndex = 7
        Me.colDocType.Width = 52
        '
        'colStatus
        '
        Me.colStatus.FieldName = "Status"
        Me.colStatus.Name = "colStatus"
        Me.colStatus.OptionsColumn.AllowEdit = False
        Me.colStatus.Visible = True
        Me.colStatus.VisibleIndex = 8
        Me.colStatus.Width = 52
        '
        'colSystemFileId
        '
        Me.colSystemFileId.FieldName = "SystemFileId"
        Me.colSystemFileId.Name = "colSystemFileId"
        Me.colSystemFileId.OptionsColumn.AllowEdit = False
        Me.colSystemFileId.Visible = True
        Me.colSystemFileId.VisibleIndex = 9
        Me.colSystemFileId.Width = 72
        '
        'DocEntryBindingSource
        '
        Me.DocEntryBindingSource.DataSource = GetType(DocEntry)
        '
        'ButtonItemNewFolder
        '
        Me.ButtonItemNewFolder.Caption = "New folder"
        Me.ButtonItemNewFolder.Glyph = My.Resources.Resources.NewFolderSmall
        Me.ButtonItemNewFolder.Id = 47
        Me.ButtonItemNewFolder.Name = "ButtonItemNewFolder"
        Me.ButtonItemNewFolder.RibbonStyle = DevExpress.XtraBars.Ribbon.RibbonItemStyles.SmallWithText
        '
        'DocExplorer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(834, 573)
        Me.Controls.Add(Me.PanelControl1)
        Me.Controls.Add(Me.RibbonControl)
        Me.FormBorderEffect = DevExpress.XtraEditors.FormBorderEffect.Glow
        Me.Name = "DocExplorer"
        Me.Ribbon = Me.RibbonControl
        Me.Text = "DocExplorer"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgs, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        CType(Me.TreeList1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DocEntryBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents RibbonControl As DevExpress.XtraBars.Ribbon.RibbonControl
    Private WithEvents imgs As DevExpress.Utils.ImageCollection
    Private WithEvents ButtonItemHelp As DevExpress.XtraBars.BarButtonItem
    Private WithEvents ButtonItemNavigationPane As DevExpress.XtraBars.BarSubItem
    Private WithEvents ButtonCheckItemNavigationPane As DevExpress.XtraBars.BarCheckItem
    Private WithEvents ButtonCheckItemShowFavorites As DevExpress.XtraBars.BarCheckItem
    Private WithEvents ButtonCheckItemShowLibraries As DevExpress.XtraBars.BarCheckItem
    Private WithEvents ButtonItemItemCheckBoxes As DevExpress.XtraBars.BarCheckItem
    Private WithEvents ButtonItemFileNameExtensions As DevExpress.XtraBars.BarCheckItem
    Private WithEvents ButtonItemHiddenItems As DevExpress.XtraBars.BarCheckItem
    Private WithEvents btnHideSelectedItems As DevExpress.XtraBars.BarButtonItem
    Private WithEvents ButtonItemCopy As DevExpress.XtraBars.BarButtonItem
    Private WithEvents ButtonItemPaste As DevExpress.XtraBars.BarButtonItem
    Private WithEvents ButtonItemOutBox As DevExpress.XtraBars.BarSubItem
    Private WithEvents ButtonItemDocumentsServer As DevExpress.XtraBars.BarButtonItem
    Private WithEvents ButtonItemMail As DevExpress.XtraBars.BarButtonItem
    Private WithEvents ButtonItemSync As DevExpress.XtraBars.BarButtonItem
    Private WithEvents ButtonItemSharedFolder As DevExpress.XtraBars.BarButtonItem
    Private WithEvents ButtonItemChooseLocation As DevExpress.XtraBars.BarButtonItem
    Private WithEvents ButtonItemInbox As DevExpress.XtraBars.BarSubItem
    Private WithEvents ButtonItemNewItem As DevExpress.XtraBars.BarSubItem
    Private WithEvents ButtonItemNewShortcut As DevExpress.XtraBars.BarButtonItem
    Private WithEvents ButtonItemNewExcel As DevExpress.XtraBars.BarButtonItem
    Private WithEvents ButtonItemNewWordFile As DevExpress.XtraBars.BarButtonItem
    Private WithEvents ButtonItemNewReviewNote As DevExpress.XtraBars.BarButtonItem
    Private WithEvents ButtonItemNewTickMarkTemplate As DevExpress.XtraBars.BarButtonItem
    Private WithEvents ButtonItemNewFax As DevExpress.XtraBars.BarButtonItem
    Private WithEvents ButtonItemLetter As DevExpress.XtraBars.BarButtonItem
    Private WithEvents ButtonItemEdit As DevExpress.XtraBars.BarButtonItem
    Private WithEvents ButtonItemPreparerSignOff As DevExpress.XtraBars.BarButtonItem
    Private WithEvents btnSelectNone As DevExpress.XtraBars.BarButtonItem
    Private WithEvents ButtonItemAttention As DevExpress.XtraBars.BarButtonItem
    Private WithEvents ButtonItemPropertiesFolder As DevExpress.XtraBars.BarButtonItem
    Private WithEvents ButtonItemRemoveProperties As DevExpress.XtraBars.BarButtonItem
    Private WithEvents ButtonItemDelete As DevExpress.XtraBars.BarButtonItem
    Private WithEvents ButtonItemRecycle As DevExpress.XtraBars.BarButtonItem
    Private WithEvents ButtonItemPermanentlyDelete As DevExpress.XtraBars.BarButtonItem
    Private WithEvents ButtonItemShowRecycleConfirmation As DevExpress.XtraBars.BarCheckItem
    Private WithEvents ButtonItemProperties As DevExpress.XtraBars.BarButtonItem
    Private WithEvents btnOpen As DevExpress.XtraBars.BarButtonItem
    Private WithEvents ButtonItemOptions As DevExpress.XtraBars.BarButtonItem
    Private WithEvents ButtonItemChangeFilderOptions As DevExpress.XtraBars.BarButtonItem
    Private WithEvents rgbiViewStyle As DevExpress.XtraBars.RibbonGalleryBarItem
    Private WithEvents ContextItemOpen As DevExpress.XtraBars.BarButtonItem
    Private WithEvents ContextItemCut As DevExpress.XtraBars.BarButtonItem
    Private WithEvents ContextItemCopy As DevExpress.XtraBars.BarButtonItem
    Private WithEvents ContextItemPaste As DevExpress.XtraBars.BarButtonItem
    Private WithEvents ContextItemDelete As DevExpress.XtraBars.BarButtonItem
    Private WithEvents ContextItemRename As DevExpress.XtraBars.BarButtonItem
    Private WithEvents ContextItemProperties As DevExpress.XtraBars.BarButtonItem
    Private WithEvents PageHome As DevExpress.XtraBars.Ribbon.RibbonPage
    Private WithEvents PageGroupClipboard As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private WithEvents PageGroupOrganize As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Private WithEvents PageGroupSelect As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents NewDocFromFolder As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents TreeList1 As DevExpress.XtraTreeList.TreeList
    Friend WithEvents colDocRef As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents colDocumentName As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents colPreparer As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents colReviewer As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents colOpenNotes As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents colClosedNotes As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents colAttentionFlag As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents colDocType As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents colStatus As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents colSystemFileId As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents DocEntryBindingSource As System.Windows.Forms.BindingSource
    Private WithEvents ButtonItemNewFolder As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonOpenningDocuments As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem1 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem2 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem3 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageView As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents BarButtonExpandAll As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonCollapseAll As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonCloseAuditFile As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents RibbonPageGroup2 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents BarButtonMemo As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonFolder As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonPowerPointPresentation As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonMoreTemplate As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem4 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonImportFiles As DevExpress.XtraBars.BarButtonItem
End Class
