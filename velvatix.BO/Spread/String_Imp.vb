Imports System.Globalization
Imports System.Text.RegularExpressions

Namespace BO

    ''' <summary>PadLeft(text, length, [char]): the text padded on the left to a length with a character (default
    ''' a space); a longer text is left as it is.</summary>
    Public Class PadLeft_Imp
        Inherits SpreadImpBase
        Protected Overridable Function Pad(pText As String, pLength As Integer, pChar As Char) As String
            Return pText.PadLeft(pLength, pChar)
        End Function
        Public Overrides Function Evaluate(args As Object()) As Object
            Dim _c = ArgStr(args, 2, " ")
            Return Pad(ArgStr(args, 0), CInt(ArgNum(args, 1)), If(_c = String.Empty, " "c, _c(0)))
        End Function
    End Class

    ''' <summary>PadRight(text, length, [char]): the text padded on the right.</summary>
    Public Class PadRight_Imp
        Inherits PadLeft_Imp
        Protected Overrides Function Pad(pText As String, pLength As Integer, pChar As Char) As String
            Return pText.PadRight(pLength, pChar)
        End Function
    End Class

    ''' <summary>Cindex(list, n): the n-th item (from 1) of a comma-separated list such as MyStaff gives, empty
    ''' past its end; given a text instead of n, the position of that item in the list (0 when absent).</summary>
    Public Class Cindex_Imp
        Inherits SpreadImpBase
        Public Overrides Function Evaluate(args As Object()) As Object
            Dim _items = ArgStr(args, 0).Split(","c).Select(Function(s) s.Trim()).ToList()
            Dim _n = Arg(args, 1)
            If TypeOf _n Is Double Then
                Dim _i = CInt(_n)
                Return If(_i >= 1 AndAlso _i <= _items.Count, _items(_i - 1), String.Empty)
            End If
            Dim _find = ArgStr(args, 1).Trim()
            Return CDbl(_items.FindIndex(Function(s) s.Equals(_find, StringComparison.OrdinalIgnoreCase)) + 1)
        End Function
    End Class

    ''' <summary>SValue(value, format, [culture], [empty]): the value as text in a .NET format (a number format,
    ''' or a date format for a date value) and culture (default en-US, so the text is the same on every
    ''' machine); the empty text (default "") when the value is empty.</summary>
    Public Class SValue_Imp
        Inherits SpreadImpBase
        Public Overrides Function Evaluate(args As Object()) As Object
            Dim _v = Arg(args, 0), _format = ArgStr(args, 1)
            If _v Is Nothing OrElse String.Empty.Equals(_v) Then Return ArgStr(args, 3)
            Dim _culture As CultureInfo
            Try
                _culture = CultureInfo.GetCultureInfo(ArgStr(args, 2, "en-US"))
            Catch ex As CultureNotFoundException
                _culture = CultureInfo.GetCultureInfo("en-US")
            End Try
            Dim _isDateFormat = Regex.IsMatch(_format, "[yMdHhms]") AndAlso Not Regex.IsMatch(_format, "^[NnFfCcPpEeDdXxGg]\d*$")
            If _isDateFormat Then
                Dim _d = SpreadArgs.ToDate(_v)
                If _d.HasValue Then Return _d.Value.ToString(_format, _culture)
            End If
            Dim _num As Double
            If TypeOf _v Is Double Then Return CDbl(_v).ToString(_format, _culture)
            If TypeOf _v Is String AndAlso Double.TryParse(CStr(_v), NumberStyles.Float, CultureInfo.InvariantCulture, _num) Then Return _num.ToString(_format, _culture)
            If TypeOf _v Is Boolean Then Return If(CBool(_v), "TRUE", "FALSE")
            Return String.Format(_culture, "{0:" & _format & "}", _v)
        End Function
    End Class

    ''' <summary>TT_XLB_EB(source, separator, [filter]...): the records of a data-store table joined by the separator
    ''' (", " when empty). The source is the table name, optionally followed by "|" and a format of {Column}
    ''' placeholders (default the first column). A filter "Column=Value" keeps the matching records; any other
    ''' argument (such as a cell given only to make the formula recalculate) is ignored.</summary>
    Public Class TT_XLB_EB_Imp
        Inherits SpreadImpBase
        Public Overrides Function Evaluate(args As Object()) As Object
            Dim _source = ArgStr(args, 0).Split({"|"c}, 2)
            Dim _t = DataStore.Load(_source(0).Trim())
            If _t.Columns.Count = 0 Then Return String.Empty
            Dim _format = If(_source.Length > 1, _source(1), "{" & _t.Columns(0).ColumnName & "}")
            Dim _sep = ArgStr(args, 1)
            Dim _rows = _t.AsEnumerable()
            For _i = 2 To If(args Is Nothing, 0, args.Length) - 1
                Dim _m = Regex.Match(ArgStr(args, _i), "^\s*([^=]+?)\s*=\s*(.*?)\s*$")
                Dim _c = If(_m.Success, SpreadArgs.Col(_t, _m.Groups(1).Value), Nothing)
                If _c Is Nothing Then Continue For
                Dim _v = _m.Groups(2).Value
                _rows = _rows.Where(Function(r) SpreadArgs.Text(r, _c).Equals(_v, StringComparison.OrdinalIgnoreCase))
            Next
            Return String.Join(If(_sep = String.Empty, ", ", _sep), _rows.Select(Function(r) Regex.Replace(_format, "\{([^{}]+)\}",
                                Function(m) If(_t.Columns.Contains(m.Groups(1).Value), SpreadArgs.Text(r, _t.Columns(m.Groups(1).Value)), m.Value))))
        End Function
    End Class

End Namespace
