Imports System.Drawing.Imaging
Imports System.Globalization
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Text.RegularExpressions

''' <summary>Extensions for text, dictionaries of arguments, files, images and exceptions.</summary>
''' <remarks>
''' Variables in commands and texts are written in square brackets: "lanletec://DDB?id=[DdbPage]".
''' Arguments are written as a query string: "k1=v1&amp;k2=v2"; a part without "=" is a positional value
''' (the first one has the empty key, the next ones "#1", "#2"...).
''' </remarks>
Public Module spcExtensions

    Private ReadOnly BoxedVariablePattern As New Regex("\[([^\[\]]+)\]", RegexOptions.Compiled)

#Region " Text "
    ''' <summary>True when pText contains a match of pPattern (ignoring case unless pIgnoreCase is False); False for Nothing.</summary>
    <Extension()>
    Public Function MatchesRegExp(pText As String, pPattern As String, Optional pIgnoreCase As Boolean = True) As Boolean
        If pText Is Nothing OrElse pPattern Is Nothing Then Return False
        Return Regex.IsMatch(pText, pPattern, If(pIgnoreCase, RegexOptions.IgnoreCase, RegexOptions.None))
    End Function

    ''' <summary>The text as a whole number: 0 when it is empty or not a number; decimals are cut ("3.7" gives 3).</summary>
    <Extension()>
    Public Function ToInteger(pValue As String) As Integer
        Return CInt(Math.Truncate(ToDecimal(pValue)))
    End Function

    ''' <summary>The value as a whole number (see ToInteger of a text); not an extension, so that an unqualified call
    ''' ToInteger(x) inside a class is not read as Me.ToInteger.</summary>
    Public Function ToInteger(pValue As Object) As Integer
        If TypeOf pValue Is Boolean Then Return If(CBool(pValue), 1, 0)
        If pValue Is Nothing OrElse TypeOf pValue Is DBNull Then Return 0
        If TypeOf pValue Is String Then Return ToInteger(CStr(pValue))
        Try
            Return CInt(Math.Truncate(Convert.ToDecimal(pValue, CultureInfo.InvariantCulture)))
        Catch ex As Exception
            Return ToInteger(pValue.ToString())
        End Try
    End Function

    ''' <summary>The text as a floating number; 0 when it is empty or not a number.</summary>
    <Extension()>
    Public Function ToDouble(pValue As String) As Double
        If String.IsNullOrWhiteSpace(pValue) Then Return 0
        Dim _value As Double
        If Double.TryParse(pValue.Trim(), NumberStyles.Any, CultureInfo.InvariantCulture, _value) Then Return _value
        If Double.TryParse(pValue.Trim(), NumberStyles.Any, CultureInfo.CurrentCulture, _value) Then Return _value
        Return 0
    End Function

    ''' <summary>The text as a number (read in the invariant, then the current culture); 0 when it is empty or not a number.</summary>
    <Extension()>
    Public Function ToDecimal(pValue As String) As Decimal
        If String.IsNullOrWhiteSpace(pValue) Then Return 0D
        Dim _value As Decimal
        If Decimal.TryParse(pValue.Trim(), NumberStyles.Any, CultureInfo.InvariantCulture, _value) Then Return _value
        If Decimal.TryParse(pValue.Trim(), NumberStyles.Any, CultureInfo.CurrentCulture, _value) Then Return _value
        Return 0D
    End Function

    Public Function ToDecimal(pValue As Object) As Decimal
        If pValue Is Nothing OrElse TypeOf pValue Is DBNull Then Return 0D
        If TypeOf pValue Is String Then Return ToDecimal(CStr(pValue))
        Try
            Return Convert.ToDecimal(pValue, CultureInfo.InvariantCulture)
        Catch ex As Exception
            Return ToDecimal(pValue.ToString())
        End Try
    End Function

    ''' <summary>The date and time as a stamp for file names: yyyyMMdd_HHmmss.</summary>
    <Extension()>
    Public Function ToDateTimeString(pDate As Date) As String
        Return pDate.ToString("yyyyMMdd_HHmmss", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>The last dotted segment: "velvatix.UI.PDFViewUC" gives "PDFViewUC", "c:\a\b.xlsx" gives "xlsx".</summary>
    <Extension()>
    Public Function Leaf(pText As String) As String
        If String.IsNullOrEmpty(pText) Then Return String.Empty
        Return pText.Substring(pText.LastIndexOf("."c) + 1)
    End Function

    ''' <summary>The schema name of a class: its full name with nested classes joined by dots ("velvatix.BO.CMD").</summary>
    <Extension()>
    Public Function ToClassSchemaName(pType As Type) As String
        If pType Is Nothing Then Return String.Empty
        Return pType.FullName.Replace("+"c, "."c)
    End Function

    ''' <summary>The code part of an object's text: "[ABC] Name" or "Name (ABC)" gives ABC, "ABC - Name" or "ABC: Name" gives ABC.</summary>
    <Extension()>
    Public Function TakeCodeFromID(pId As String) As String
        If String.IsNullOrWhiteSpace(pId) Then Return String.Empty
        Dim _text = pId.Trim()
        Dim _m = Regex.Match(_text, "^\[([^\]]+)\]|\(([^\)]+)\)$")
        If _m.Success Then Return If(_m.Groups(1).Success, _m.Groups(1).Value, _m.Groups(2).Value).Trim()
        Dim _sep = Regex.Match(_text, "\s+-\s+|:\s*")
        If _sep.Success AndAlso _sep.Index > 0 Then Return _text.Substring(0, _sep.Index).Trim()
        Return _text
    End Function

    Private ReadOnly ReservedWords As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "ADD", "ALL", "ALTER", "AND", "ANY", "AS", "ASC", "BETWEEN", "BY", "CASE", "CHECK", "COLUMN", "CREATE", "DATABASE",
        "DEFAULT", "DELETE", "DESC", "DISTINCT", "DROP", "ELSE", "END", "EXEC", "EXISTS", "FROM", "FULL", "GROUP", "HAVING",
        "IN", "INDEX", "INNER", "INSERT", "INTO", "IS", "JOIN", "KEY", "LEFT", "LIKE", "NOT", "NULL", "OR", "ORDER", "OUTER",
        "PRIMARY", "PROCEDURE", "RIGHT", "SELECT", "SET", "TABLE", "THEN", "TOP", "UNION", "UNIQUE", "UPDATE", "VALUES",
        "VIEW", "WHEN", "WHERE"}

    ''' <summary>True when the word is an SQL keyword and so cannot be used as a plain column name.</summary>
    <Extension()>
    Public Function IsReservedWord(pWord As String) As Boolean
        Return Not String.IsNullOrEmpty(pWord) AndAlso ReservedWords.Contains(pWord.Trim())
    End Function
#End Region

#Region " Variables and arguments "
    ''' <summary>The names of the [variables] in the text, each once; with pWithBrackets the brackets are kept.</summary>
    <Extension()>
    Public Function GetBoxedVariables(pText As String, Optional pWithBrackets As Boolean = False) As List(Of String)
        Dim _list As New List(Of String)
        If String.IsNullOrEmpty(pText) Then Return _list
        For Each _m As Match In BoxedVariablePattern.Matches(pText)
            Dim _name = If(pWithBrackets, _m.Value, _m.Groups(1).Value)
            If Not _list.Contains(_name, StringComparer.OrdinalIgnoreCase) Then _list.Add(_name)
        Next
        Return _list
    End Function

    ''' <summary>The text with each [variable] replaced by its value in pDictionary (names compared ignoring case).
    ''' Variables not in the dictionary stay as they are, or become pMissingValue when pReplaceMissing.</summary>
    <Extension()>
    Public Function DecorateWithDictionary(Of T)(pText As String, pDictionary As IDictionary(Of String, T), Optional pReplaceMissing As Boolean = False, Optional pMissingValue As String = "") As String
        Dim _values As Dictionary(Of String, Object) = Nothing
        If pDictionary IsNot Nothing Then
            _values = New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
            For Each _pair In pDictionary
                If _pair.Key IsNot Nothing Then _values(_pair.Key) = _pair.Value
            Next
        End If
        Return DecorateWithDictionary(pText, CObj(_values), pReplaceMissing, pMissingValue)
    End Function

    ''' <summary>As above, for a dictionary known only as an object (any IDictionary; Nothing or another object gives no values).</summary>
    <Extension()>
    Public Function DecorateWithDictionary(pText As String, pDictionary As Object, Optional pReplaceMissing As Boolean = False, Optional pMissingValue As String = "") As String
        If String.IsNullOrEmpty(pText) Then Return If(pText, String.Empty)
        Dim _lookup As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Dim _entries = TryCast(pDictionary, IDictionary)
        If _entries IsNot Nothing Then
            For Each _entry As DictionaryEntry In _entries
                If _entry.Key IsNot Nothing Then _lookup(_entry.Key.ToString()) = If(_entry.Value Is Nothing, String.Empty, _entry.Value.ToString())
            Next
        End If
        Return BoxedVariablePattern.Replace(pText, Function(m As Match)
                                                        Dim _value As String = Nothing
                                                        If _lookup.TryGetValue(m.Groups(1).Value, _value) Then Return _value
                                                        Return If(pReplaceMissing, pMissingValue, m.Value)
                                                    End Function)
    End Function

    ''' <summary>True when the text is one [variable].</summary>
    <Extension()>
    Public Function InsideBoxBracket(pText As String) As Boolean
        Return Not String.IsNullOrEmpty(pText) AndAlso Regex.IsMatch(pText.Trim(), "^\[[^\[\]]+\]$")
    End Function

    ''' <summary>The text without its surrounding brackets: "[Code]" gives "Code".</summary>
    <Extension()>
    Public Function RemoveBoxBracket(pText As String) As String
        If String.IsNullOrEmpty(pText) Then Return String.Empty
        Return Regex.Replace(pText.Trim(), "^\[|\]$", String.Empty)
    End Function

    ''' <summary>The arguments of a query string ("k1=v1&amp;k2=v2", a leading "?" allowed); keys compared ignoring case and,
    ''' with pLowerCaseKeys, written in lower case. Values are taken as they are (no URL decoding: compressed texts keep their "+").</summary>
    <Extension()>
    Public Function SplitToParaDic(pText As String, Optional pLowerCaseKeys As Boolean = True) As Dictionary(Of String, String)
        Dim _dic As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        If String.IsNullOrEmpty(pText) Then Return _dic
        Dim _positional = 0
        For Each _part In pText.TrimStart("?"c).Split("&"c)
            If _part.Length = 0 Then Continue For
            Dim _eq = _part.IndexOf("="c)
            If _eq < 0 Then
                _dic(If(_positional = 0, String.Empty, "#" & _positional)) = _part
                _positional += 1
            Else
                Dim _key = _part.Substring(0, _eq).Trim()
                If pLowerCaseKeys Then _key = _key.ToLowerInvariant()
                _dic(_key) = _part.Substring(_eq + 1)
            End If
        Next
        Return _dic
    End Function

    ''' <summary>The arguments as a query string: "k1=v1&amp;k2=v2" (positional values without key).</summary>
    <Extension()>
    Public Function ToParametersString(pDictionary As IDictionary(Of String, String)) As String
        If pDictionary Is Nothing Then Return String.Empty
        Return String.Join("&", From _pair In pDictionary
                                Select If(String.IsNullOrEmpty(_pair.Key) OrElse _pair.Key.StartsWith("#"), _pair.Value, _pair.Key & "=" & _pair.Value))
    End Function

    ''' <summary>The main value of a set of arguments: the first value; empty when there is none.</summary>
    <Extension()>
    Public Function DefaultValue(pDictionary As IDictionary(Of String, String)) As String
        If pDictionary Is Nothing OrElse pDictionary.Count = 0 Then Return String.Empty
        Return If(pDictionary.Values.First(), String.Empty)
    End Function

    <Extension()>
    Public Function GetValueByKey(pDictionary As IDictionary(Of String, String), pKey As String, Optional pDefault As String = "") As String
        Dim _value As String = Nothing
        If pDictionary IsNot Nothing AndAlso pKey IsNot Nothing AndAlso pDictionary.TryGetValue(pKey, _value) Then Return _value
        Return pDefault
    End Function

    ''' <summary>Adds the entries of pSource to pTarget; keys already there keep their value unless pOverwrite.</summary>
    <Extension()>
    Public Sub Merge(Of TValue)(pTarget As IDictionary(Of String, TValue), pSource As IDictionary, Optional pOverwrite As Boolean = False)
        If pTarget Is Nothing OrElse pSource Is Nothing Then Return
        For Each _entry As DictionaryEntry In pSource
            Dim _key = CStr(_entry.Key)
            If pOverwrite OrElse Not pTarget.ContainsKey(_key) Then
                pTarget(_key) = If(_entry.Value Is Nothing OrElse TypeOf _entry.Value Is TValue, CType(_entry.Value, TValue),
                                   CType(Microsoft.VisualBasic.CompilerServices.Conversions.ChangeType(_entry.Value, GetType(TValue)), TValue))
            End If
        Next
    End Sub

    ''' <summary>Puts the child element in place of the child of the same name, or adds it when there is none.</summary>
    <Extension()>
    Public Sub InsertUpdate(pParent As XElement, pChild As XElement)
        Dim _old = pParent.Element(pChild.Name)
        If _old Is Nothing Then pParent.Add(pChild) Else _old.ReplaceWith(pChild)
    End Sub

    ''' <summary>Sets pKey to pValue, adding it or replacing its value.</summary>
    <Extension()>
    Public Sub InsertUpdate(Of TValue)(pDictionary As IDictionary(Of String, TValue), pKey As String, pValue As TValue)
        pDictionary(pKey) = pValue
    End Sub

    ''' <summary>The row as column name to value text (DBNull gives ""), for the columns pColumns or, when Nothing, all columns.</summary>
    <Extension()>
    Public Function DataRow2Dic(pRow As DataRow, Optional pColumns As IEnumerable(Of String) = Nothing) As Dictionary(Of String, String)
        Dim _dic As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        If pRow Is Nothing Then Return _dic
        For Each _col As DataColumn In pRow.Table.Columns
            If pColumns IsNot Nothing AndAlso Not pColumns.Contains(_col.ColumnName, StringComparer.OrdinalIgnoreCase) Then Continue For
            _dic(_col.ColumnName) = If(pRow.IsNull(_col), String.Empty, pRow(_col).ToString())
        Next
        Return _dic
    End Function

    ''' <summary>A copy of the arguments (same key comparer) that the caller may change.</summary>
    <Extension()>
    Public Function CloneDic(pDictionary As Dictionary(Of String, String)) As Dictionary(Of String, String)
        If pDictionary Is Nothing Then Return New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Return New Dictionary(Of String, String)(pDictionary, pDictionary.Comparer)
    End Function

    ''' <summary>The entries as readable text, one "key = value" a line.</summary>
    <Extension()>
    Public Function DumpToString(Of TValue)(pDictionary As IDictionary(Of String, TValue)) As String
        If pDictionary Is Nothing Then Return String.Empty
        Return String.Join(Environment.NewLine, From _pair In pDictionary Select String.Format("{0} = {1}", _pair.Key, _pair.Value))
    End Function

    ''' <summary>The items joined by pSeparator, each between pPrefix and pPostfix: ({"a","b"}, "'", ",", "'") gives 'a','b'.</summary>
    <Extension()>
    Public Function ConvertToParameter(pItems As IEnumerable, pPrefix As String, pSeparator As String, pPostfix As String) As String
        If pItems Is Nothing Then Return String.Empty
        Dim _parts As New List(Of String)
        For Each _item In pItems
            _parts.Add(pPrefix & If(_item Is Nothing, String.Empty, _item.ToString()) & pPostfix)
        Next
        Return String.Join(pSeparator, _parts)
    End Function
#End Region

#Region " Files "
    ''' <summary>The file name with its extension, without the folder.</summary>
    <Extension()>
    Public Function FileName(pPath As String) As String
        If String.IsNullOrEmpty(pPath) Then Return String.Empty
        Return Path.GetFileName(pPath.Replace("\"c, Path.DirectorySeparatorChar))
    End Function

    ''' <summary>The file name without folder and extension.</summary>
    <Extension()>
    Public Function ShortFileName(pPath As String) As String
        If String.IsNullOrEmpty(pPath) Then Return String.Empty
        Return Path.GetFileNameWithoutExtension(pPath.Replace("\"c, Path.DirectorySeparatorChar))
    End Function
#End Region

#Region " Serialization, images and fonts "
    ''' <summary>The object (which must be serializable) as base64 text.</summary>
    <Extension()>
    Public Function Base64Serializer(Of T)(pObject As T) As String
        Using _stream As New MemoryStream
            Dim _formatter As New BinaryFormatter
            _formatter.Serialize(_stream, pObject)
            Return Convert.ToBase64String(_stream.ToArray())
        End Using
    End Function

    ''' <summary>A deep copy of a serializable object.</summary>
    <Extension()>
    Public Function CloneObject(Of T)(pObject As T) As T
        If pObject Is Nothing Then Return pObject
        Using _stream As New MemoryStream
            Dim _formatter As New BinaryFormatter
            _formatter.Serialize(_stream, pObject)
            _stream.Position = 0
            Return DirectCast(_formatter.Deserialize(_stream), T)
        End Using
    End Function

    ''' <summary>The object written by Base64Serializer; Nothing for empty text.</summary>
    <Extension()>
    Public Function Base64DeSerializer(pText As String) As Object
        If String.IsNullOrWhiteSpace(pText) Then Return Nothing
        Using _stream As New MemoryStream(Convert.FromBase64String(pText.Trim()))
            Dim _formatter As New BinaryFormatter
            Return _formatter.Deserialize(_stream)
        End Using
    End Function

    ''' <summary>The image written as base64 text in the given format; empty for no image.</summary>
    <Extension()>
    Public Function ToBase64String(pImage As Image, pFormat As ImageFormat) As String
        If pImage Is Nothing Then Return String.Empty
        Using _stream As New MemoryStream
            pImage.Save(_stream, pFormat)
            Return Convert.ToBase64String(_stream.ToArray())
        End Using
    End Function

    ''' <summary>The image of base64 text (see ToBase64String); Nothing for empty or unreadable text.</summary>
    <Extension()>
    Public Function ToImg(pText As String) As Image
        If String.IsNullOrWhiteSpace(pText) Then Return Nothing
        Try
            Dim _bytes = Convert.FromBase64String(pText.Trim())
            Using _stream As New MemoryStream(_bytes)
                Return New Bitmap(Image.FromStream(_stream))
            End Using
        Catch ex As FormatException
            Return Nothing
        Catch ex As ArgumentException
            Return Nothing
        End Try
    End Function

    ''' <summary>The font as invariant text ("Segoe UI, 9pt, style=Bold"); empty for no font.</summary>
    <Extension()>
    Public Function ToText(pFont As Font) As String
        If pFont Is Nothing Then Return String.Empty
        Return New FontConverter().ConvertToInvariantString(pFont)
    End Function

    ''' <summary>The font of a text written by ToText; Nothing for empty or unreadable text.</summary>
    <Extension()>
    Public Function ToFont(pText As String) As Font
        If String.IsNullOrWhiteSpace(pText) Then Return Nothing
        Try
            Return CType(New FontConverter().ConvertFromInvariantString(pText), Font)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
#End Region

#Region " Exceptions "
    ''' <summary>An error alert for the exception (see velvatixCmdArgs.NewErrorAlert).</summary>
    <Extension()>
    Public Function CreateVelvatixCmdArg(pException As Exception) As velvatixCmdArgs
        Return velvatixCmdArgs.NewErrorAlert(pException)
    End Function

    ''' <summary>Appends the exception to pText: type, message and stack of it and of each inner exception.</summary>
    <Extension()>
    Public Sub Dump(pException As Exception, ByRef pText As String)
        Dim _sb As New System.Text.StringBuilder(If(pText, String.Empty))
        Dim _ex = pException
        While _ex IsNot Nothing
            _sb.AppendLine(String.Format("{0}: {1}", _ex.GetType().FullName, _ex.Message))
            If Not String.IsNullOrEmpty(_ex.StackTrace) Then _sb.AppendLine(_ex.StackTrace)
            _ex = _ex.InnerException
        End While
        pText = _sb.ToString()
    End Sub
#End Region

End Module

''' <summary>The same helpers under their older module name, called as jalratoExtensions.Name(...).</summary>
Public NotInheritable Class jalratoExtensions
    Private Sub New()
    End Sub

    Public Shared Function MatchesRegExp(pText As String, pPattern As String, Optional pIgnoreCase As Boolean = True) As Boolean
        Return spcExtensions.MatchesRegExp(pText, pPattern, pIgnoreCase)
    End Function

    Public Shared Function ToInteger(pValue As Object) As Integer
        Return spcExtensions.ToInteger(pValue)
    End Function

    Public Shared Function GetBoxedVariables(pText As String, Optional pWithBrackets As Boolean = False) As List(Of String)
        Return spcExtensions.GetBoxedVariables(pText, pWithBrackets)
    End Function

    Public Shared Function DecorateWithDictionary(Of T)(pText As String, pDictionary As IDictionary(Of String, T), Optional pReplaceMissing As Boolean = False, Optional pMissingValue As String = "") As String
        Return spcExtensions.DecorateWithDictionary(pText, pDictionary, pReplaceMissing, pMissingValue)
    End Function

    Public Shared Function DecorateWithDictionary(pText As String, pDictionary As Object, Optional pReplaceMissing As Boolean = False, Optional pMissingValue As String = "") As String
        Return spcExtensions.DecorateWithDictionary(pText, pDictionary, pReplaceMissing, pMissingValue)
    End Function

    Public Shared Function SplitToParaDic(pText As String, Optional pLowerCaseKeys As Boolean = True) As Dictionary(Of String, String)
        Return spcExtensions.SplitToParaDic(pText, pLowerCaseKeys)
    End Function

    Public Shared Function DefaultValue(pDictionary As IDictionary(Of String, String)) As String
        Return spcExtensions.DefaultValue(pDictionary)
    End Function
End Class
