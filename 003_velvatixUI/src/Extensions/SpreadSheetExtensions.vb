' Extension helpers that connect a DevExpress SpreadsheetControl with FlexCel workbooks and with
' value pickers. LoadXls copies a FlexCel XlsFile into the control through a memory stream, and
' Remove_XLL_Prefix then rewrites formulas in the loaded document. DataSelect fills a cell from a
' link, first using GetSingleCellDic to substitute single-cell defined names into the link.
' WorkSheet_PopupMenuShowing adds a quick-print entry to the cell context menu.
Imports DevExpress.Spreadsheet
Imports DevExpress.XtraSpreadsheet
Imports FlexCel.Core
Imports FlexCel.XlsAdapter
Imports velvatix.BO
Imports velvatix.Helper.Context
Imports System.Text.RegularExpressions
Imports velvatix.Helper

Namespace Extensions
  Public Module SpreadSheetExtensions
    <System.Runtime.CompilerServices.Extension>
    Public Sub LoadXls(ByVal _spread As SpreadsheetControl, ByVal _xls As XlsFile)
      If _xls Is Nothing OrElse _spread Is Nothing Then Return

      Using stream = New System.IO.MemoryStream()
        ' The workbook is written to memory first; in debug mode a second copy is also saved under
        ' a timestamped report file name.
        _xls.Save(stream)
        If velvatixContext.DebugMode Then
          _xls.Save(FlexcelRepository.GetReportFileNameWithTimeStamp(_xls.ActiveFileName.ShortFileName(), False))
        End If
        ' Rewind so LoadDocument reads from the start of what Save just wrote.
        stream.Position = 0

        TextLogger.Debug("Opening file with spread")
        ' The format the file was opened with picks the loader; Xlsx and any format not listed
        ' fall through to OpenXml.
        If _xls.FileFormatWhenOpened = TFileFormats.Xls Then
          _spread.LoadDocument(stream, DocumentFormat.Xls)
        ElseIf _xls.FileFormatWhenOpened = TFileFormats.Xlsm Then
          _spread.LoadDocument(stream, DocumentFormat.Xlsm)
        ElseIf _xls.FileFormatWhenOpened = TFileFormats.Xlsx Then
          _spread.LoadDocument(stream, DocumentFormat.OpenXml)
        ElseIf _xls.FileFormatWhenOpened = TFileFormats.Text Then
          _spread.LoadDocument(stream, DocumentFormat.Text)
        Else
          _spread.LoadDocument(stream, DocumentFormat.OpenXml)
        End If
      End Using
    End Sub

    ''' <summary>
    ''' Removes the prefix from formulas
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Sub Remove_XLL_Prefix(ByVal _spread As SpreadsheetControl)
      If _spread.Document Is Nothing Then Return
      ' BeginUpdate and EndUpdate bracket the loop so the document refreshes once after all
      ' formulas change.
      _spread.Document.BeginUpdate()
      For Each ws As Worksheet In _spread.Document.Worksheets
        Dim cells = ws.GetExistingCells()
        For Each c As Cell In cells
          If c.HasFormula Then
            ' Either prefix is removed wherever it appears in the formula, ignoring case, so a
            ' prefixed call keeps only the function name.
            c.Formula = Regex.Replace(c.Formula, "_XLL\.PHOEBUSXL\.FUNCTIONS\.|PhoebusXL\.Functions\.",
                                      String.Empty, RegexOptions.IgnoreCase)
            If c.Formula.MatchesRegExp("TT_XLB_EB", True) Then
              ' In these formulas, the text after a comma, quote, comma sequence, up to the next
              ' ')', ',' or ';', is replaced with A1; for example X(1,",B7) becomes X(1,",A1).
              c.Formula = Regex.Replace(c.Formula, "(?<=\,\""\,)[^\)\,;]+", "A1")
            End If
          End If
        Next
      Next
      _spread.Document.EndUpdate()
    End Sub


    <System.Runtime.CompilerServices.Extension>
    Public Function GetCellComment(ByVal pCell As Cell) As String
      ' Returns the text of the first comment on the cell, or an empty string when the cell is
      ' Nothing or has no comment.
      GetCellComment = String.Empty
      If pCell Is Nothing Then Return ""
      Dim clist = pCell.Worksheet.Comments.GetComments(pCell)
      If Not clist Is Nothing Then
        For Each cm As Comment In clist
          Return cm.Text
        Next
      End If
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function GetSingleCellDic(ByVal pSheet As Worksheet) As Dictionary(Of String, String)
      GetSingleCellDic = New Dictionary(Of String, String)
      For Each dn In pSheet.Workbook.DefinedNames
        ' Only names whose range is exactly one cell are kept, mapped to that cell's text; for a
        ' repeated name the first one wins, and multi-cell or range-less names are skipped.
        If Not GetSingleCellDic.ContainsKey(dn.Name) Then
          If dn.Range IsNot Nothing AndAlso dn.Range.RowCount = 1 AndAlso dn.Range.ColumnCount = 1 Then
            GetSingleCellDic.Add(dn.Name, DNz(dn.Range.Value.TextValue, String.Empty))
          End If
        End If
      Next
    End Function


    <System.Runtime.CompilerServices.Extension>
    Public Sub DataSelect(ByVal target As Cell, url As String)
      ' Nothing happens for a missing cell, a locked cell or an empty link.
      If target Is Nothing OrElse target.Protection.Locked OrElse String.IsNullOrEmpty(url) Then Return
      ' Placeholders in the link are filled from the workbook's single-cell names before the link
      ' is parsed.
      If url.GetBoxedVariables(False).Count > 0 Then
        Dim EXCEL_DICTIONARY = GetSingleCellDic(target.Worksheet)
        url = url.DecorateWithDictionary(EXCEL_DICTIONARY, False, "")
      End If

      If url.MatchesRegExp("^phoebus\:\/\/", True) Then
        Dim plk As velvatixCmdArgs = velvatixCmdArgs.NewArgsFromURLLink(url)

        ' The picker code comes from a lookup= or lookupset= value and stops at the next &, so
        ' ...?lookup=Date&x=1 gives Date; without such a value, the parsed link's ShortCut is
        ' used.
        Dim shortcode As String = Regex.Match(url, "(?<=lookup\=)[^\&]+|(?<=lookupset\=)[^\&]+").Value
        If String.IsNullOrEmpty(shortcode) Then shortcode = plk.ShortCut

        If shortcode.MatchesRegExp("^Date$|^Calendar$", True) Then
          ' When SelectValue returns Nothing the cell is left unchanged; otherwise the date is
          ' reformatted using the link's format key, with yyyy-MM-dd as the fallback.
          Dim dtStr As String = DateSelector.SelectValue("")
          If dtStr IsNot Nothing Then
            Dim sdtStr = dtStr
            Dim dtFormat = plk.GetValueByKey("format", "yyyy-MM-dd")
            target.SetValue(SmartDate.Parse(dtStr).ToString(dtFormat))
          End If
        ElseIf shortcode.MatchesRegExp("^Hour$|^Time$", True) Then
          ' The time picker starts at the current time; an empty result leaves the cell unchanged,
          ' and the fallback output format is HH:mm:ss.
          Dim timeStr As String = TimeSelector.SelectValue(String.Format("{0:HH:mm:ss}", Now))
          If Not String.IsNullOrEmpty(timeStr) Then
            Dim sdtStr = timeStr
            Dim dtFormat = plk.GetValueByKey("format", "HH:mm:ss")
            target.SetValue(SmartTime.Parse(timeStr).ToString(dtFormat))
          End If
        Else
          Dim tst As String = ValueSelector.SelectValue(shortcode, "", "", Nothing, "")
          If tst IsNot Nothing Then
            target.SetValue(tst)
          End If
        End If
      End If
    End Sub


    <System.Runtime.CompilerServices.Extension>
    Public Sub WorkSheet_PopupMenuShowing(sender As Object, e As PopupMenuShowingEventArgs)
      ' Only the cell context menu gets the extra item; a new Quick Print item and click handler
      ' are created each time that menu opens, and a click prints the control.
      If e.MenuType = SpreadsheetMenuType.Cell Then
        Dim toolControl = DirectCast(sender, SpreadsheetControl)
        If e.Menu IsNot Nothing Then
          Dim miRefresh As New DevExpress.Utils.Menu.DXMenuItem(SatResourceProxy.ResStr("QuickPrint"))
          miRefresh.Image = ResourceProxy.GetImg("miniPrint", Nothing)
          CType(e.Menu, DevExpress.Utils.Menu.DXSubMenuItem).Items.Add(miRefresh)
          AddHandler miRefresh.Click, Sub() toolControl.PrintControl("")
        End If
      End If
    End Sub
  End Module
End Namespace
