Imports System.Globalization

Namespace BO

#Region "User and settings"
    ''' <summary>RunAs([field]): the code of the user the program runs as; with a field name, that field of the
    ''' user's employee record (table EMP).</summary>
    Public Class RunAs_Imp
        Inherits SpreadImpBase
        Public Overrides Function Evaluate(args As Object()) As Object
            Dim _field = ArgStr(args, 0)
            If _field = String.Empty Then Return SpreadArgs.CurrentUser()
            Dim _emp = Staff.Employees()
            Return SpreadArgs.Text(Staff.Mine(_emp), SpreadArgs.Col(_emp, _field))
        End Function
    End Class

    ''' <summary>DAG([user]): the data-access group of a user (default the current one), from table USR
    ''' (UserCode, DAG).</summary>
    Public Class DAG_Imp
        Inherits SpreadImpBase
        Public Overrides Function Evaluate(args As Object()) As Object
            Dim _user = ArgStr(args, 0, SpreadArgs.CurrentUser())
            Dim _t = DataStore.Load("USR")
            Dim _uc = SpreadArgs.Col(_t, "UserCode", "Code")
            If _uc Is Nothing Then Return String.Empty
            Dim _row = _t.AsEnumerable().FirstOrDefault(Function(r) SpreadArgs.Text(r, _uc).Equals(_user, StringComparison.OrdinalIgnoreCase))
            Return SpreadArgs.Text(_row, SpreadArgs.Col(_t, "DAG", "DataAccessGroup"))
        End Function
    End Class

    ''' <summary>Setting([code]): the value of a setting (table SETTING: Code, Value); without a code, the codes of
    ''' all settings, comma-separated.</summary>
    Public Class Setting_Imp
        Inherits SpreadImpBase
        Public Overrides Function Evaluate(args As Object()) As Object
            Dim _code = ArgStr(args, 0)
            If _code <> String.Empty Then Return SpreadArgs.Setting(_code)
            Dim _t = DataStore.Load("SETTING")
            Dim _c = SpreadArgs.Col(_t, "Code")
            Return If(_c Is Nothing, String.Empty, String.Join(",", _t.AsEnumerable().Select(Function(r) SpreadArgs.Text(r, _c))))
        End Function
    End Class

    ''' <summary>SLookup(source, key, [field]): a field (default the description) of the record with the key in a
    ''' source: a data-store table keyed by Code (or its first column), or else a category of table LOOKUP
    ''' (Category, Code, Descriptn). Empty when the key is not found.</summary>
    Public Class SLookup_Imp
        Inherits SpreadImpBase
        Public Overrides Function Evaluate(args As Object()) As Object
            Dim _source = ArgStr(args, 0), _key = ArgStr(args, 1), _field = ArgStr(args, 2)
            Dim _t = DataStore.Load(_source)
            Dim _rows = _t.AsEnumerable()
            If _t.Rows.Count = 0 Then
                _t = DataStore.Load("LOOKUP")
                Dim _cat = SpreadArgs.Col(_t, "Category", "LookupCategory")
                If _cat Is Nothing Then Return String.Empty
                _rows = _t.AsEnumerable().Where(Function(r) SpreadArgs.Text(r, _cat).Equals(_source, StringComparison.OrdinalIgnoreCase))
            End If
            If _t.Columns.Count = 0 Then Return String.Empty
            Dim _kc = If(SpreadArgs.Col(_t, "Code"), _t.Columns(0))
            Dim _row = _rows.FirstOrDefault(Function(r) SpreadArgs.Text(r, _kc).Equals(_key, StringComparison.OrdinalIgnoreCase))
            Dim _fc = If(_field = String.Empty, If(SpreadArgs.Col(_t, "Descriptn", "Description", "Name"), _t.Columns(Math.Min(1, _t.Columns.Count - 1))), SpreadArgs.Col(_t, _field))
            Return SpreadArgs.Text(_row, _fc)
        End Function
    End Class
#End Region

#Region "Numbering"
    ''' <summary>The numbering sequences: table SEQ (Code, Prefix, LastNo, Length).</summary>
    Friend Module Sequences
        Friend Function Find(pCode As String, ByRef pTable As DataTable) As DataRow
            pTable = DataStore.Load("SEQ")
            Dim _c = SpreadArgs.Col(pTable, "Code")
            If _c Is Nothing Then Return Nothing
            Return pTable.AsEnumerable().FirstOrDefault(Function(r) SpreadArgs.Text(r, _c).Equals(pCode, StringComparison.OrdinalIgnoreCase))
        End Function

        Friend Function LastNo(pTable As DataTable, pRow As DataRow) As Long
            Dim _n As Long
            Long.TryParse(SpreadArgs.Text(pRow, SpreadArgs.Col(pTable, "LastNo")), _n)
            Return _n
        End Function
    End Module

    ''' <summary>NextCode(sequence): the code the sequence gives next (prefix and the next number padded to the
    ''' sequence's length), without taking it.</summary>
    Public Class NextCode_Imp
        Inherits SpreadImpBase
        Public Overrides Function Evaluate(args As Object()) As Object
            Dim _t As DataTable = Nothing
            Dim _row = Sequences.Find(ArgStr(args, 0), _t)
            If _row Is Nothing Then Return "#N/A"
            Dim _len As Integer
            Integer.TryParse(SpreadArgs.Text(_row, SpreadArgs.Col(_t, "Length")), _len)
            Return SpreadArgs.Text(_row, SpreadArgs.Col(_t, "Prefix")) & (Sequences.LastNo(_t, _row) + 1).ToString(CultureInfo.InvariantCulture).PadLeft(_len, "0"c)
        End Function
    End Class

    ''' <summary>NextSeqNo(sequence, [n]): the number the sequence gives n numbers ahead (default 1: the next one),
    ''' without taking it; 1 for a sequence not yet used.</summary>
    Public Class NextSeqNo_Imp
        Inherits SpreadImpBase
        Public Overrides Function Evaluate(args As Object()) As Object
            Dim _t As DataTable = Nothing
            Dim _row = Sequences.Find(ArgStr(args, 0), _t)
            Return CDbl(If(_row Is Nothing, 0, Sequences.LastNo(_t, _row)) + ArgNum(args, 1, 1))
        End Function
    End Class
#End Region

#Region "Conversions"
    ''' <summary>Conv2BA(amount, currency): the amount in the base currency (setting BaseCurrency), at the latest
    ''' rate of the currency up to today in table RATE (CurCode, RateDate, Rate).</summary>
    Public Class Conv2BA_Imp
        Inherits SpreadImpBase
        Public Overrides Function Evaluate(args As Object()) As Object
            Dim _amount = ArgNum(args, 0), _cur = ArgStr(args, 1)
            If _cur = String.Empty OrElse _cur.Equals(SpreadArgs.Setting("BaseCurrency"), StringComparison.OrdinalIgnoreCase) Then Return _amount
            Dim _t = DataStore.Load("RATE")
            Dim _cc = SpreadArgs.Col(_t, "CurCode", "Currency"), _dc = SpreadArgs.Col(_t, "RateDate", "Date"), _rc = SpreadArgs.Col(_t, "Rate")
            If _cc Is Nothing OrElse _rc Is Nothing Then Return "#N/A"
            Dim _best = _t.AsEnumerable().Where(Function(r) SpreadArgs.Text(r, _cc).Equals(_cur, StringComparison.OrdinalIgnoreCase)).
                Select(Function(r) New With {.D = If(SpreadArgs.ToDate(SpreadArgs.Text(r, _dc)), Date.MinValue), .R = SpreadArgs.Text(r, _rc)}).
                Where(Function(x) x.D <= Date.Today).OrderByDescending(Function(x) x.D).FirstOrDefault()
            Dim _rate As Double
            If _best Is Nothing OrElse Not Double.TryParse(_best.R, NumberStyles.Float, CultureInfo.InvariantCulture, _rate) Then Return "#N/A"
            Return _amount * _rate
        End Function
    End Class

    ''' <summary>SConv(value, type): the value converted to a type: N number, I integer, D date (yyyy-MM-dd),
    ''' P period (PPP/YYYY), B Boolean, T or S text (a number in invariant form).</summary>
    Public Class SConv_Imp
        Inherits SpreadImpBase
        Public Overrides Function Evaluate(args As Object()) As Object
            Dim _v = Arg(args, 0)
            Select Case (ArgStr(args, 1) & "T").ToUpperInvariant().Substring(0, 1)
                Case "N" : Return ArgNum(args, 0)
                Case "I" : Return Math.Round(ArgNum(args, 0))
                Case "D"
                    Dim _d = SpreadArgs.ToDate(_v)
                    Return If(_d.HasValue, DateText(_d.Value), "#VALUE!")
                Case "P"
                    Dim _p = FiscalPeriod.Parse(_v)
                    Return If(_p.HasValue, _p.Value.Format(), "#VALUE!")
                Case "B" : Return ArgBool(args, 0)
                Case Else : Return ArgStr(args, 0)
            End Select
        End Function
    End Class
#End Region

End Namespace
