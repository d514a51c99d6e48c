' Stand-in for DevExpress.Spreadsheet (workbook model): a Workbook hands on to ClosedXML for xlsx and evaluates
' formulas of the form =NAME(arg, ...) that call a registered custom function; other formulas go to ClosedXML (with
' custom calls, and cells computed by them, put in as values where ClosedXML cannot evaluate them).
Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions
Imports ClosedXML.Excel
Imports DevExpress.Spreadsheet.Functions

Namespace DevExpress.Spreadsheet

    Public Enum DocumentFormat
        Undefined
        OpenXml
        Xls
        Xlsm
        Text
        Csv
    End Enum

    Public Class CustomFunctionCollection
        Inherits List(Of ICustomFunction)
        Public Overloads Function Contains(pName As String) As Boolean
            Return Item(pName) IsNot Nothing
        End Function
        Default Public Overloads ReadOnly Property Item(pName As String) As ICustomFunction
            Get
                Return Me.FirstOrDefault(Function(f) String.Equals(f.Name, pName, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property
    End Class

    Public Interface IWorkbook
        ReadOnly Property GlobalCustomFunctions As CustomFunctionCollection
        ReadOnly Property CustomFunctions As CustomFunctionCollection
        ReadOnly Property Worksheets As WorksheetCollection
        ReadOnly Property DefinedNames As IEnumerable(Of DefinedName)
        Sub BeginUpdate()
        Sub EndUpdate()
        Sub Calculate()
        Sub LoadDocument(pStream As Stream, pFormat As DocumentFormat)
        Sub LoadDocument(pFileName As String)
        Sub SaveDocument(pStream As Stream, pFormat As DocumentFormat)
        Sub SaveDocument(pFileName As String, Optional pFormat As DocumentFormat = DocumentFormat.OpenXml)
    End Interface

    Partial Public Class Workbook
        Implements IWorkbook
        Private Shared ReadOnly _global As New CustomFunctionCollection
        Private _xl As XLWorkbook
        Private _sheets As WorksheetCollection
        Public Event Changed As EventHandler

        Public Sub New()
            Init(New XLWorkbook())
        End Sub

        Private Sub Init(pXl As XLWorkbook)
            If pXl.Worksheets.Count = 0 Then pXl.AddWorksheet("Sheet1")
            _xl = pXl
            _sheets = New WorksheetCollection(Me)
        End Sub

        ''' <summary>The ClosedXML workbook behind this one.</summary>
        Public ReadOnly Property XLWorkbook As XLWorkbook
            Get
                Return _xl
            End Get
        End Property
        ''' <summary>Functions known to every workbook.</summary>
        Public ReadOnly Property GlobalCustomFunctions As CustomFunctionCollection Implements IWorkbook.GlobalCustomFunctions
            Get
                Return _global
            End Get
        End Property
        Public ReadOnly Property CustomFunctions As New CustomFunctionCollection Implements IWorkbook.CustomFunctions
        Public ReadOnly Property Worksheets As WorksheetCollection Implements IWorkbook.Worksheets
            Get
                Return _sheets
            End Get
        End Property
        Public ReadOnly Property DefinedNames As IEnumerable(Of DefinedName) Implements IWorkbook.DefinedNames
            Get
                Dim _list = _xl.NamedRanges.Select(Function(n) New DefinedName(Me, n)).ToList()
                For Each ws In _xl.Worksheets
                    _list.AddRange(ws.NamedRanges.Select(Function(n) New DefinedName(Me, n)))
                Next
                Return _list
            End Get
        End Property
        ''' <summary>
        ''' BeginUpdate does nothing here, so each change takes effect at once; in DevExpress it
        ''' suspends recalculation and change notifications until the matching EndUpdate.
        ''' </summary>
        Public Sub BeginUpdate() Implements IWorkbook.BeginUpdate
        End Sub
        Public Sub EndUpdate() Implements IWorkbook.EndUpdate
            OnChanged()
        End Sub
        ''' <summary>
        ''' No formulas are recalculated; this only raises Changed, because cell values here are
        ''' evaluated afresh on each read, while DevExpress recalculates the workbook's formulas.
        ''' </summary>
        Public Sub Calculate() Implements IWorkbook.Calculate
            OnChanged()
        End Sub
        Friend Sub OnChanged()
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Public Sub LoadDocument(pStream As Stream, pFormat As DocumentFormat) Implements IWorkbook.LoadDocument
            If pFormat = DocumentFormat.Text OrElse pFormat = DocumentFormat.Csv Then
                ' Lines are split at every comma (or tab) with no handling of quoted fields, and
                ' each field is stored as text, whereas DevExpress import honours quotes and
                ' detects numbers and dates.
                Dim _wb As New XLWorkbook(), _ws = _wb.AddWorksheet("Sheet1"), _r = 1
                Using _rd As New StreamReader(pStream)
                    Do While _rd.Peek() >= 0
                        Dim _parts = _rd.ReadLine().Split(If(pFormat = DocumentFormat.Csv, ","c, ControlChars.Tab))
                        For _c = 0 To _parts.Length - 1
                            _ws.Cell(_r, _c + 1).Value = _parts(_c)
                        Next
                        _r += 1
                    Loop
                End Using
                Init(_wb)
            Else
                ' ClosedXML reads the source stream again when saving: keep a copy of its own
                Dim _copy As New MemoryStream
                pStream.CopyTo(_copy)
                _copy.Position = 0
                Init(New XLWorkbook(_copy))
            End If
            OnChanged()
        End Sub
        Public Sub LoadDocument(pFileName As String) Implements IWorkbook.LoadDocument
            Using _fs = File.OpenRead(pFileName)
                ' Only a .csv extension selects a format here; .txt, .xls and any other file are
                ' read as xlsx, while DevExpress chooses the format from the extension.
                LoadDocument(_fs, If(pFileName.EndsWith(".csv", StringComparison.OrdinalIgnoreCase), DocumentFormat.Csv, DocumentFormat.OpenXml))
            End Using
        End Sub
        ''' <summary>Saves as xlsx (ClosedXML writes no xls; every binary format is written as xlsx).</summary>
        ''' <remarks>ClosedXML reads its parts again from the stream it last saved to: it saves to a stream of its own.</remarks>
        Public Sub SaveDocument(pStream As Stream, pFormat As DocumentFormat) Implements IWorkbook.SaveDocument
            ' pFormat is not read: Csv and Text also come out as xlsx, where DevExpress writes
            ' delimited text.
            Dim _own As New MemoryStream
            _xl.SaveAs(_own)
            _own.Position = 0
            _own.CopyTo(pStream)
        End Sub
        Public Sub SaveDocument(pFileName As String, Optional pFormat As DocumentFormat = DocumentFormat.OpenXml) Implements IWorkbook.SaveDocument
            Using _fs = File.Create(pFileName)
                SaveDocument(_fs, pFormat)
            End Using
        End Sub

        ''' <summary>A registered function by name, or by the last part of a dotted (add-in prefixed) name.</summary>
        Friend Function FindFunction(pName As String) As ICustomFunction
            Dim _leaf = pName.Substring(pName.LastIndexOf("."c) + 1)
            Return If(If(CustomFunctions(pName), _global(pName)), If(CustomFunctions(_leaf), _global(_leaf)))
        End Function

#Region "Evaluation"
        Private Shared ReadOnly NoCall As New Object
        Private Shared ReadOnly CallPattern As New Regex("^\s*=?\s*([A-Za-z_][\w\.]*)\s*\((.*)\)\s*$", RegexOptions.Singleline)
        Private Shared ReadOnly RefPattern As New Regex("^(?:'?([^'!]+)'?!)?(\$?[A-Za-z]{1,3}\$?\d+)$")

        ''' <summary>The value of a ClosedXML cell: a registered custom function call is evaluated here, any other
        ''' formula by ClosedXML; a formula ClosedXML cannot evaluate (it uses custom functions inside or through
        ''' the cells it refers to) is evaluated again with those calls and cells put in as values.</summary>
        Friend Function CellObject(pCell As IXLCell) As Object
            If Not pCell.HasFormula Then Return pCell.Value
            If Not _busy.Add(pCell) Then Return "#REF!"
            Try
                Dim _res As Object
                Try
                    _res = CallCustom(pCell.FormulaA1, pCell.Worksheet, pCell)
                Catch ex As Exception
                    Return "#VALUE!"
                End Try
                If _res IsNot NoCall Then Return _res
                Try
                    Return pCell.Value
                Catch ex As Exception
                    Return pCell.Worksheet.Evaluate(Inline(pCell.FormulaA1, pCell.Worksheet))
                End Try
            Catch ex As Exception
                ' what nothing here can evaluate: the value last saved with the file, if any
                Return If(String.IsNullOrEmpty(Convert.ToString(pCell.CachedValue)), "#NAME?", pCell.CachedValue)
            Finally
                _busy.Remove(pCell)
            End Try
        End Function

        Private ReadOnly _busy As New HashSet(Of IXLCell)
        Private Shared ReadOnly TokenPattern As New Regex("\G(?:""(?:[^""]|"""")*""|(?<range>(?:(?<sh>'[^']+'|[A-Za-z_][\w\.]*)!)?\$?[A-Za-z]{1,3}\$?\d+:\$?[A-Za-z]{1,3}\$?\d+)|(?<!:)(?<ref>(?:(?<sh>'[^']+'|[A-Za-z_][\w\.]*)!)?\$?[A-Za-z]{1,3}\$?\d+)(?![\w(:!])|(?<call>[A-Za-z_][\w\.]*)\s*\(|[A-Za-z_][\w\.]*)")

        ''' <summary>The expression with each registered function call and each reference to a formula cell replaced
        ''' by its value as a literal.</summary>
        Private Function Inline(pExpr As String, pSheet As IXLWorksheet) As String
            Dim _sb As New Text.StringBuilder, _i = 0
            Do While _i < pExpr.Length
                Dim _m = TokenPattern.Match(pExpr, _i)
                If Not _m.Success Then
                    _sb.Append(pExpr(_i)) : _i += 1
                ElseIf _m.Groups("call").Success AndAlso FindFunction(_m.Groups("call").Value) IsNot Nothing Then
                    Dim _depth = 0, _quoted = False, _j = _i + _m.Length - 1
                    Do While _j < pExpr.Length
                        If pExpr(_j) = """"c Then _quoted = Not _quoted
                        If Not _quoted AndAlso pExpr(_j) = "("c Then _depth += 1
                        If Not _quoted AndAlso pExpr(_j) = ")"c Then _depth -= 1
                        If _depth = 0 Then Exit Do
                        _j += 1
                    Loop
                    Dim _res = CallCustom(pExpr.Substring(_i, Math.Min(_j + 1, pExpr.Length) - _i), pSheet, Nothing)
                    ' a call left open, such as "=WDayCount(", is no value
                    If _res Is NoCall Then Throw New FormatException("Unfinished call in " & pExpr)
                    _sb.Append(Literal(_res))
                    _i = _j + 1
                ElseIf _m.Groups("range").Success Then
                    ' a range holding formula cells becomes the list of its values (as SUM, MIN, MAX... take them)
                    Dim _ws = If(_m.Groups("sh").Success, _xl.Worksheet(_m.Groups("sh").Value.Trim("'"c)), pSheet)
                    Dim _cells = _ws.Range(_m.Value.Substring(_m.Value.IndexOf("!"c) + 1).Replace("$", "")).Cells().ToList()
                    _sb.Append(If(_cells.Any(Function(c) c.HasFormula), String.Join(",", _cells.Where(Function(c) Not c.IsEmpty()).Select(Function(c) Literal(CellObject(c)))), _m.Value))
                    _i += _m.Length
                ElseIf _m.Groups("ref").Success Then
                    Dim _ws = If(_m.Groups("sh").Success, _xl.Worksheet(_m.Groups("sh").Value.Trim("'"c)), pSheet)
                    Dim _cell = _ws.Cell(_m.Groups("ref").Value.Substring(_m.Groups("ref").Value.IndexOf("!"c) + 1).Replace("$", ""))
                    _sb.Append(If(_cell.HasFormula, Literal(CellObject(_cell)), _m.Value))
                    _i += _m.Length
                Else
                    _sb.Append(_m.Value) : _i += _m.Length
                End If
            Loop
            Return _sb.ToString()
        End Function

        Private Shared Function Literal(pValue As Object) As String
            If pValue Is Nothing OrElse pValue Is NoCall Then Return "0"
            If TypeOf pValue Is Boolean Then Return If(CBool(pValue), "TRUE", "FALSE")
            If TypeOf pValue Is String Then Return """" & CStr(pValue).Replace("""", """""") & """"
            Dim _pv = ParameterValue.FromObject(pValue)
            Return If(_pv.IsNumeric, _pv.NumericValue.ToString("R", CultureInfo.InvariantCulture), """" & _pv.ToString() & """")
        End Function

        Private Function CallCustom(pExpr As String, pSheet As IXLWorksheet, pCell As IXLCell) As Object
            Dim _m = CallPattern.Match(pExpr)
            If Not _m.Success Then Return NoCall
            Dim _f = FindFunction(_m.Groups(1).Value)
            If _f Is Nothing OrElse Not ClosesAtEnd(_m.Groups(2).Value) Then Return NoCall
            Dim _args As New List(Of ParameterValue)
            If _m.Groups(2).Value.Trim() <> String.Empty Then
                For Each _a In SplitArgs(_m.Groups(2).Value)
                    _args.Add(ArgValue(_a, pSheet))
                Next
            End If
            Dim _ctx As New EvaluationContext With {.Sheet = Worksheets.Find(pSheet)}
            If pCell IsNot Nothing Then _ctx.Row = pCell.Address.RowNumber - 1 : _ctx.Column = pCell.Address.ColumnNumber - 1
            Dim _pv = _f.Evaluate(_args, _ctx)
            If _pv Is Nothing Then Return String.Empty
            Return If(_pv.IsError, _pv.ErrorText, If(_pv.ToObject(), String.Empty))
        End Function

        Private Shared Function ClosesAtEnd(pInner As String) As Boolean
            Dim _depth = 0, _quoted = False
            For Each _ch In pInner
                If _ch = """"c Then _quoted = Not _quoted
                If _quoted Then Continue For
                If _ch = "("c Then _depth += 1
                If _ch = ")"c Then _depth -= 1
                If _depth < 0 Then Return False
            Next
            Return True
        End Function

        Private Shared Function SplitArgs(pInner As String) As List(Of String)
            Dim _list As New List(Of String), _depth = 0, _quoted = False, _start = 0
            For _i = 0 To pInner.Length - 1
                Dim _ch = pInner(_i)
                If _ch = """"c Then _quoted = Not _quoted
                If _quoted Then Continue For
                If _ch = "("c Then _depth += 1
                If _ch = ")"c Then _depth -= 1
                If (_ch = ","c OrElse _ch = ";"c) AndAlso _depth = 0 Then _list.Add(pInner.Substring(_start, _i - _start)) : _start = _i + 1
            Next
            _list.Add(pInner.Substring(_start))
            Return _list
        End Function

        ''' <summary>
        ''' Each argument reaches the function as a single value: a reference or named range gives
        ''' the value of its (first) cell, whatever the function's Parameters declare, while
        ''' DevExpress passes a range to a parameter declared as Reference. Argument counts are not
        ''' checked against Parameters either.
        ''' </summary>
        Private Function ArgValue(pText As String, pSheet As IXLWorksheet) As ParameterValue
            Dim _t = pText.Trim()
            Dim _num As Double
            If _t = String.Empty Then Return ParameterValue.Empty
            If _t.Length >= 2 AndAlso _t.StartsWith("""") AndAlso _t.EndsWith("""") Then Return ParameterValue.FromObject(_t.Substring(1, _t.Length - 2).Replace("""""", """"))
            If _t.Equals("TRUE", StringComparison.OrdinalIgnoreCase) OrElse _t.Equals("FALSE", StringComparison.OrdinalIgnoreCase) Then Return ParameterValue.FromObject(_t.Equals("TRUE", StringComparison.OrdinalIgnoreCase))
            If Double.TryParse(_t, NumberStyles.Float, CultureInfo.InvariantCulture, _num) Then Return ParameterValue.FromObject(_num)
            Dim _res = CallCustom(_t, pSheet, Nothing)
            If _res IsNot NoCall Then Return ParameterValue.FromObject(_res)
            Dim _m = RefPattern.Match(_t)
            If _m.Success Then
                Dim _ws = If(_m.Groups(1).Success, _xl.Worksheet(_m.Groups(1).Value), pSheet)
                Return ParameterValue.FromObject(CellObject(_ws.Cell(_m.Groups(2).Value.Replace("$", ""))))
            End If
            Dim _named = _xl.NamedRanges.FirstOrDefault(Function(n) n.Name.Equals(_t, StringComparison.OrdinalIgnoreCase))
            If _named IsNot Nothing AndAlso _named.Ranges.Count > 0 Then Return ParameterValue.FromObject(CellObject(_named.Ranges.First().FirstCell()))
            Try
                Return ParameterValue.FromObject(pSheet.Evaluate(_t))
            Catch ex As Exception
                Return New ParameterValue With {.ErrorText = "#NAME?"}
            End Try
        End Function
#End Region
    End Class

    Partial Public Class WorksheetCollection
        Inherits List(Of Worksheet)
        Private ReadOnly _book As Workbook
        Friend Sub New(pBook As Workbook)
            _book = pBook
            For Each _ws In pBook.XLWorkbook.Worksheets
                Add(New Worksheet(pBook, _ws))
            Next
            ActiveWorksheet = Me.FirstOrDefault()
        End Sub
        Public Property ActiveWorksheet As Worksheet
        Default Public Overloads ReadOnly Property Item(pName As String) As Worksheet
            Get
                Return Me.FirstOrDefault(Function(w) w.Name.Equals(pName, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property
        Friend Overloads Function Find(pSheet As IXLWorksheet) As Worksheet
            Return Me.FirstOrDefault(Function(w) w.XLSheet Is pSheet)
        End Function
        Public Overloads Function Add(pName As String) As Worksheet
            Dim _ws = New Worksheet(_book, _book.XLWorkbook.AddWorksheet(pName))
            Add(_ws)
            Return _ws
        End Function
    End Class

    Partial Public Class Worksheet
        Public ReadOnly Property Workbook As Workbook
        Public ReadOnly Property XLSheet As IXLWorksheet
        Public ReadOnly Property Comments As CommentCollection
        Friend Sub New(pBook As Workbook, pSheet As IXLWorksheet)
            Workbook = pBook : XLSheet = pSheet : Comments = New CommentCollection()
        End Sub
        Public Property Name As String
            Get
                Return XLSheet.Name
            End Get
            Set(value As String)
                XLSheet.Name = value
            End Set
        End Property
        ''' <summary>A cell by 0-based row and column index.</summary>
        Public ReadOnly Property Cells(pRow As Integer, pColumn As Integer) As Cell
            Get
                Return New Cell(Me, XLSheet.Cell(pRow + 1, pColumn + 1))
            End Get
        End Property
        ''' <summary>A cell or range by A1 reference.</summary>
        Default Public ReadOnly Property Item(pReference As String) As Range
            Get
                Return Range(pReference)
            End Get
        End Property
        Public Function Range(pReference As String) As Range
            If Not pReference.Contains(":") Then Return New Cell(Me, XLSheet.Cell(pReference.Replace("$", "")))
            Return New Range(Me, XLSheet.Range(pReference.Replace("$", "")))
        End Function
        Public Function GetExistingCells() As IEnumerable(Of Cell)
            Return XLSheet.CellsUsed(True).Select(Function(c) New Cell(Me, c)).ToList()
        End Function
        Public Sub Calculate()
            ' As with Workbook.Calculate, nothing is recalculated; only the workbook's Changed
            ' event is raised.
            Workbook.OnChanged()
        End Sub
    End Class

    ''' <summary>A cell's value: empty, a number, a text, a Boolean or an error.</summary>
    Partial Public Class CellValue
        Inherits ParameterValue
        Friend Sub New(pValue As Object)
            SetObject(pValue)
            If TypeOf pValue Is String AndAlso Regex.IsMatch(CStr(pValue), "^#(NULL!|DIV/0!|VALUE!|REF!|NAME\?|NUM!|N/A)$") Then ErrorText = CStr(pValue)
        End Sub
        Public Shared Shadows Function FromObject(pValue As Object) As CellValue
            Return New CellValue(pValue)
        End Function
    End Class

    Partial Public Class Range
        Public ReadOnly Property Worksheet As Worksheet
        Protected ReadOnly XLRange As IXLRange
        Friend Sub New(pSheet As Worksheet, pRange As IXLRange)
            Worksheet = pSheet : XLRange = pRange
        End Sub
        Public ReadOnly Property RowCount As Integer
            Get
                Return XLRange.RowCount()
            End Get
        End Property
        Public ReadOnly Property ColumnCount As Integer
            Get
                Return XLRange.ColumnCount()
            End Get
        End Property
        ''' <summary>0-based index of the top row / left column.</summary>
        Public ReadOnly Property TopRowIndex As Integer
            Get
                Return XLRange.RangeAddress.FirstAddress.RowNumber - 1
            End Get
        End Property
        Public ReadOnly Property LeftColumnIndex As Integer
            Get
                Return XLRange.RangeAddress.FirstAddress.ColumnNumber - 1
            End Get
        End Property
        ''' <summary>A cell of the range by 0-based row and column offset.</summary>
        Default Public Overridable ReadOnly Property Item(pRow As Integer, pColumn As Integer) As Cell
            Get
                Return New Cell(Worksheet, XLRange.Cell(pRow + 1, pColumn + 1))
            End Get
        End Property
        ''' <summary>The value of the top-left cell.</summary>
        Public Overridable Property Value As CellValue
            Get
                Return Item(0, 0).Value
            End Get
            Set(value As CellValue)
                ' Setting writes only the top-left cell, unlike DevExpress, where assigning Value
                ' to a range puts it in every cell of the range.
                Item(0, 0).Value = value
            End Set
        End Property
    End Class

    Public Class CellProtection
        Private ReadOnly _cell As IXLCell
        Friend Sub New(pCell As IXLCell)
            _cell = pCell
        End Sub
        ''' <summary>True only for a locked cell on a protected sheet (as locking takes effect).</summary>
        Public Property Locked As Boolean
            Get
                ' In DevExpress, Locked reports the cell's format flag, true by default, whether
                ' or not the sheet is protected. Here the setter writes that flag, but the getter
                ' also requires sheet protection, so True set on an unprotected sheet reads back
                ' as False.
                Return _cell.Worksheet.IsProtected AndAlso _cell.Style.Protection.Locked
            End Get
            Set(value As Boolean)
                _cell.Style.Protection.Locked = value
            End Set
        End Property
    End Class

    Partial Public Class Cell
        Inherits Range
        Public ReadOnly Property XLCell As IXLCell
        Friend Sub New(pSheet As Worksheet, pCell As IXLCell)
            MyBase.New(pSheet, pCell.AsRange())
            XLCell = pCell
        End Sub
        Public ReadOnly Property RowIndex As Integer
            Get
                Return XLCell.Address.RowNumber - 1
            End Get
        End Property
        Public ReadOnly Property ColumnIndex As Integer
            Get
                Return XLCell.Address.ColumnNumber - 1
            End Get
        End Property
        Public ReadOnly Property HasFormula As Boolean
            Get
                Return XLCell.HasFormula
            End Get
        End Property
        Public Property Formula As String
            Get
                Return If(XLCell.HasFormula, "=" & XLCell.FormulaA1, String.Empty)
            End Get
            Set(value As String)
                If value IsNot Nothing AndAlso value.StartsWith("=") Then XLCell.FormulaA1 = value.Substring(1) Else XLCell.Value = value
            End Set
        End Property
        Public ReadOnly Property Protection As CellProtection
            Get
                Return New CellProtection(XLCell)
            End Get
        End Property
        Public Overrides Property Value As CellValue
            Get
                Return New CellValue(Worksheet.Workbook.CellObject(XLCell))
            End Get
            Set(value As CellValue)
                SetValue(If(value Is Nothing, Nothing, value.ToObject()))
            End Set
        End Property
        Public Sub SetValue(pValue As Object)
            XLCell.Value = pValue
        End Sub
        ''' <summary>The value as shown: a number in the cell's format, a text as it is.</summary>
        Public ReadOnly Property DisplayText As String
            Get
                Dim _v = Worksheet.Workbook.CellObject(XLCell)
                If _v Is Nothing Then Return String.Empty
                If TypeOf _v Is Boolean Then Return If(CBool(_v), "TRUE", "FALSE")
                If TypeOf _v Is Date AndAlso String.IsNullOrEmpty(XLCell.Style.NumberFormat.Format) Then Return CDate(_v).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
                If TypeOf _v Is String OrElse Not XLCell.HasFormula Then
                    Try
                        If Not XLCell.HasFormula Then Return XLCell.GetFormattedString()
                    Catch
                    End Try
                End If
                ' A formula result is shown with plain culture formatting that ignores the cell's
                ' number format, unlike DevExpress, which formats every value by it.
                Return Convert.ToString(_v, CultureInfo.CurrentCulture)
            End Get
        End Property
        Public ReadOnly Property Hyperlink As String
            Get
                If Not XLCell.HasHyperlink Then Return Nothing
                Dim _h = XLCell.Hyperlink
                Return If(_h.IsExternal, _h.ExternalAddress.OriginalString, _h.InternalAddress)
            End Get
        End Property
    End Class

    Public Class Comment
        Public Property Text As String
        Public Property Author As String
    End Class

    Public Class CommentCollection
        ''' <summary>The comments of a cell (ClosedXML keeps at most one).</summary>
        Public Function GetComments(pCell As Cell) As List(Of Comment)
            Dim _list As New List(Of Comment)
            If pCell IsNot Nothing AndAlso pCell.XLCell.HasComment Then _list.Add(New Comment With {.Text = pCell.XLCell.Comment.Text, .Author = pCell.XLCell.Comment.Author})
            Return _list
        End Function
    End Class

    Public Class DefinedName
        Private ReadOnly _book As Workbook
        Private ReadOnly _named As IXLNamedRange
        Friend Sub New(pBook As Workbook, pNamed As IXLNamedRange)
            _book = pBook : _named = pNamed
        End Sub
        Public ReadOnly Property Name As String
            Get
                Return _named.Name
            End Get
        End Property
        ''' <summary>The first range the name refers to, Nothing when it refers to none.</summary>
        Public ReadOnly Property Range As Range
            Get
                Dim _r = _named.Ranges.FirstOrDefault()
                If _r Is Nothing Then Return Nothing
                Dim _ws = _book.Worksheets.Find(_r.Worksheet)
                If _r.RowCount() = 1 AndAlso _r.ColumnCount() = 1 Then Return New Cell(_ws, _r.FirstCell())
                Return New Range(_ws, _r)
            End Get
        End Property
    End Class

End Namespace
