Imports System.Globalization

Namespace BO

    ''' <summary>
    ''' Base of Read_EN / Read_VN / Read_RU(amount, currency, sub-unit): an amount in words, capitalised, with its
    ''' currency. The currency is an ISO code the functions know (USD, EUR, VND, RUB), whose names are used, or
    ''' the unit's own name (for Russian the three forms 1|2|5 may be given, as "рубль|рубля|рублей"); the
    ''' sub-unit names the hundredths (read when there are any), or replaces the known one; empty reads none.
    ''' </summary>
    Public MustInherit Class ReadMoneyImpBase
        Inherits SpreadImpBase
        ''' <summary>Per code: English unit|units, sub|subs; Vietnamese unit, sub; Russian forms unit, sub (";f" = feminine).</summary>
        Private Shared ReadOnly _known As New Dictionary(Of String, String())(StringComparer.OrdinalIgnoreCase) From {
            {"USD", {"dollar|dollars", "cent|cents", "đô la Mỹ", "xu", "доллар|доллара|долларов", "цент|цента|центов"}},
            {"EUR", {"euro|euros", "cent|cents", "euro", "xu", "евро|евро|евро", "цент|цента|центов"}},
            {"VND", {"dong|dong", "", "đồng", "", "донг|донга|донгов", ""}},
            {"RUB", {"ruble|rubles", "kopeck|kopecks", "rúp", "kôpêch", "рубль|рубля|рублей", "копейка|копейки|копеек;f"}}}

        ''' <summary>0 English, 1 Vietnamese, 2 Russian.</summary>
        Protected MustOverride ReadOnly Property Language As Integer
        ''' <summary>
        ''' Reads a whole, non-negative count in the subclass's language and appends the unit form
        ''' that count needs; Evaluate calls it for the whole part and, through SubWords, for the
        ''' hundredths.
        ''' </summary>
        Protected MustOverride Function Words(pNumber As Long, pUnit As String) As String

        ''' <summary>
        ''' Example for Read_EN(1234.56, "USD"): unit "dollar|dollars", sub-unit "cent|cents", whole
        ''' 1234, cents 56, giving "One thousand two hundred thirty-four dollars and fifty-six
        ''' cents".
        ''' </summary>
        Public Overrides Function Evaluate(args As Object()) As Object
            ' Rounding to two places first makes the later cents step land on a whole number of
            ' hundredths, at most 99.
            Dim _amount = Math.Round(ArgNum(args, 0), 2, MidpointRounding.AwayFromZero)
            Dim _cur = ArgStr(args, 1), _sub = ArgStr(args, 2), _unit = _cur
            Dim _names As String() = Nothing
            ' The lookup ignores case. An unknown code keeps the code text itself as the unit, and
            ' the sub-unit stays as given, so an empty one reads no hundredths.
            If _known.TryGetValue(_cur, _names) Then
                ' The names sit in pairs per language: English at 0 and 1, Vietnamese at 2 and 3,
                ' Russian at 4 and 5.
                _unit = _names(Language * 2)
                If _sub = String.Empty OrElse _sub.Equals(_cur, StringComparison.OrdinalIgnoreCase) Then _sub = _names(Language * 2 + 1)
            End If
            Dim _whole = CLng(Math.Truncate(Math.Abs(_amount)))
            Dim _cents = CLng(Math.Round((Math.Abs(_amount) - _whole) * 100))
            Dim _text = Words(_whole, _unit)
            ' Hundredths are read only when there are some and a sub-unit name exists, so 5.00
            ' reads the whole part alone.
            If _cents > 0 AndAlso _sub <> String.Empty Then _text &= Joiner & SubWords(_cents, _sub)
            ' An amount that rounds to zero, such as -0.001, is not below zero after rounding and
            ' reads without the minus word.
            If _amount < 0 Then _text = Minus & _text
            ' The text is never empty, because Words always returns at least the number word and a
            ' space.
            Return Char.ToUpper(_text(0)) & _text.Substring(1)
        End Function

        ''' <summary>
        ''' Separates the whole part from the hundredths; English overrides it with " and ".
        ''' </summary>
        Protected Overridable ReadOnly Property Joiner As String
            Get
                Return " "
            End Get
        End Property
        Protected MustOverride ReadOnly Property Minus As String

        ''' <summary>
        ''' By default the hundredths are read in words like the whole part; Russian overrides this
        ''' to show figures.
        ''' </summary>
        Protected Overridable Function SubWords(pCents As Long, pSub As String) As String
            Return Words(pCents, pSub)
        End Function

        ''' <summary>The form of a unit for a count: "one|many" (English) or "1|2|5" (Russian) forms; a single form
        ''' for every count.</summary>
        Protected Shared Function Form(pUnit As String, pIndex As Integer) As String
            ' Drops any ";f" gender marker before splitting, so "копейка|копейки|копеек;f" yields
            ' three plain forms.
            Dim _forms = pUnit.Split(";"c)(0).Split("|"c)
            ' Clamping the index lets a single-form name such as "đồng" serve every count, and
            ' lets English two-form names take index 1 for "many".
            Return _forms(Math.Min(pIndex, _forms.Length - 1))
        End Function
    End Class

    ''' <summary>Read_EN(amount, currency, sub-unit): the amount in English words.</summary>
    Public Class Read_EN_Imp
        Inherits ReadMoneyImpBase
        ''' <summary>
        ''' Covers 0 to 19 so that the teens need no tens word.
        ''' </summary>
        Private Shared ReadOnly _ones As String() = {"zero", "one", "two", "three", "four", "five", "six", "seven", "eight", "nine", "ten",
            "eleven", "twelve", "thirteen", "fourteen", "fifteen", "sixteen", "seventeen", "eighteen", "nineteen"}
        ''' <summary>
        ''' Indexed by the tens digit; entries 0 and 1 stay empty because remainders below 20 come
        ''' from _ones.
        ''' </summary>
        Private Shared ReadOnly _tens As String() = {"", "", "twenty", "thirty", "forty", "fifty", "sixty", "seventy", "eighty", "ninety"}
        ''' <summary>
        ''' One entry per group of three digits; seven groups reach the largest Long value.
        ''' </summary>
        Private Shared ReadOnly _scales As String() = {"", " thousand", " million", " billion", " trillion", " quadrillion", " quintillion"}
        Protected Overrides ReadOnly Property Language As Integer = 0
        Protected Overrides ReadOnly Property Minus As String = "minus "
        Protected Overrides ReadOnly Property Joiner As String = " and "

        Friend Shared Function Number(pNumber As Long) As String
            If pNumber = 0 Then Return _ones(0)
            Dim _parts As New List(Of String), _scale = 0
            Do While pNumber > 0
                Dim _g = CInt(pNumber Mod 1000)
                ' Example 1000005: the groups are 5, 0 and 1, giving "one million five".
                If _g > 0 Then
                    Dim _s As New List(Of String)
                    If _g >= 100 Then _s.Add(_ones(_g \ 100) & " hundred")
                    Dim _r = _g Mod 100
                    If _r >= 20 Then
                        ' 45 reads "forty-five" and 40 reads "forty".
                        _s.Add(_tens(_r \ 10) & If(_r Mod 10 > 0, "-" & _ones(_r Mod 10), ""))
                    ElseIf _r > 0 Then
                        _s.Add(_ones(_r))
                    End If
                    ' Groups are taken from the lowest up, so each is inserted in front to keep
                    ' the highest first.
                    _parts.Insert(0, String.Join(" ", _s) & _scales(_scale))
                End If
                pNumber \= 1000
                _scale += 1
            Loop
            Return String.Join(" ", _parts)
        End Function

        Protected Overrides Function Words(pNumber As Long, pUnit As String) As String
            ' Only exactly 1 takes the singular; 0 reads "zero dollars".
            Return Number(pNumber) & " " & Form(pUnit, If(pNumber = 1, 0, 1))
        End Function
    End Class

    ''' <summary>Read_VN(amount, currency, sub-unit): the amount in Vietnamese words.</summary>
    Public Class Read_VN_Imp
        Inherits ReadMoneyImpBase
        Private Shared ReadOnly _digits As String() = {"không", "một", "hai", "ba", "bốn", "năm", "sáu", "bảy", "tám", "chín"}
        Private Shared ReadOnly _scales As String() = {"", " nghìn", " triệu", " tỷ", " nghìn tỷ", " triệu tỷ", " tỷ tỷ"}
        Protected Overrides ReadOnly Property Language As Integer = 1
        Protected Overrides ReadOnly Property Minus As String = "âm "

        ''' <summary>Three digits; pFull reads the hundreds and "linh" even when zero (a group after the first).</summary>
        Private Shared Function Group(pGroup As Integer, pFull As Boolean) As String
            Dim _h = pGroup \ 100, _t = (pGroup \ 10) Mod 10, _u = pGroup Mod 10
            Dim _s As New List(Of String)
            ' pFull writes "không trăm" for an inner group below 100. Example: 1005 reads "một
            ' nghìn không trăm linh năm".
            If _h > 0 OrElse pFull Then _s.Add(_digits(_h) & " trăm")
            If _t = 0 Then
                ' "linh" is added only when a hundreds word comes before a lone unit: 105 reads
                ' "một trăm linh năm", but a leading 5 reads "năm".
                If _u > 0 AndAlso _s.Count > 0 Then _s.Add("linh")
            ElseIf _t = 1 Then
                _s.Add("mười")
            Else
                _s.Add(_digits(_t) & " mươi")
            End If
            ' Units use special forms after tens: 21 reads "hai mươi mốt", 15 reads "mười lăm", 24
            ' reads "hai mươi tư", while 11 stays "mười một".
            If _u = 1 AndAlso _t >= 2 Then
                _s.Add("mốt")
            ElseIf _u = 5 AndAlso _t >= 1 Then
                _s.Add("lăm")
            ElseIf _u = 4 AndAlso _t >= 2 Then
                _s.Add("tư")
            ElseIf _u > 0 Then
                _s.Add(_digits(_u))
            End If
            Return String.Join(" ", _s)
        End Function

        Friend Shared Function Number(pNumber As Long) As String
            If pNumber = 0 Then Return _digits(0)
            Dim _groups As New List(Of Integer)
            Do While pNumber > 0
                _groups.Add(CInt(pNumber Mod 1000))
                pNumber \= 1000
            Loop
            Dim _parts As New List(Of String)
            For _i = _groups.Count - 1 To 0 Step -1
                ' Every group except the highest is read in full; zero groups are skipped
                ' entirely, with their scale word.
                If _groups(_i) > 0 Then _parts.Add(Group(_groups(_i), _i < _groups.Count - 1) & _scales(_i))
            Next
            Return String.Join(" ", _parts)
        End Function

        Protected Overrides Function Words(pNumber As Long, pUnit As String) As String
            ' Vietnamese has no plural, so the unit is appended unchanged.
            Return Number(pNumber) & " " & pUnit
        End Function
    End Class

    ''' <summary>Read_RU(amount, currency, sub-unit): the amount in Russian words (hundredths in figures, as on
    ''' Russian payment documents).</summary>
    Public Class Read_RU_Imp
        Inherits ReadMoneyImpBase
        Private Shared ReadOnly _onesM As String() = {"", "один", "два", "три", "четыре", "пять", "шесть", "семь", "восемь", "девять"}
        Private Shared ReadOnly _teens As String() = {"десять", "одиннадцать", "двенадцать", "тринадцать", "четырнадцать", "пятнадцать", "шестнадцать", "семнадцать", "восемнадцать", "девятнадцать"}
        Private Shared ReadOnly _tens As String() = {"", "", "двадцать", "тридцать", "сорок", "пятьдесят", "шестьдесят", "семьдесят", "восемьдесят", "девяносто"}
        Private Shared ReadOnly _hundreds As String() = {"", "сто", "двести", "триста", "четыреста", "пятьсот", "шестьсот", "семьсот", "восемьсот", "девятьсот"}
        Private Shared ReadOnly _scales As String() = {"", "тысяча|тысячи|тысяч;f", "миллион|миллиона|миллионов", "миллиард|миллиарда|миллиардов", "триллион|триллиона|триллионов", "квадриллион|квадриллиона|квадриллионов", "квинтиллион|квинтиллиона|квинтиллионов"}
        Protected Overrides ReadOnly Property Language As Integer = 2
        Protected Overrides ReadOnly Property Minus As String = "минус "

        ''' <summary>0 for one (1, 21...), 1 for few (2-4, 22-24...), 2 for many.</summary>
        Friend Shared Function Plural(pNumber As Long) As Integer
            ' 11 to 14 at the end of a number (for example 111) take the "many" form before the
            ' last digit is checked; 21 gives 0, 22 gives 1, and 25 or 0 gives 2.
            Dim _r100 = pNumber Mod 100, _r10 = pNumber Mod 10
            If _r100 >= 11 AndAlso _r100 <= 14 Then Return 2
            If _r10 = 1 Then Return 0
            If _r10 >= 2 AndAlso _r10 <= 4 Then Return 1
            Return 2
        End Function

        Private Shared Function Group(pGroup As Integer, pFeminine As Boolean) As String
            Dim _s As New List(Of String) From {_hundreds(pGroup \ 100)}
            Dim _r = pGroup Mod 100
            If _r >= 10 AndAlso _r < 20 Then
                _s.Add(_teens(_r - 10))
            Else
                _s.Add(_tens(_r \ 10))
                Dim _u = _r Mod 10
                _s.Add(If(pFeminine AndAlso _u = 1, "одна", If(pFeminine AndAlso _u = 2, "две", _onesM(_u))))
            End If
            Return String.Join(" ", _s.Where(Function(x) x <> String.Empty))
        End Function

        Friend Shared Function Number(pNumber As Long, pFeminine As Boolean) As String
            If pNumber = 0 Then Return "ноль"
            Dim _parts As New List(Of String), _scale = 0
            Do While pNumber > 0
                Dim _g = CInt(pNumber Mod 1000)
                If _g > 0 Then
                    ' The lowest group follows the unit's gender and higher groups follow their
                    ' scale's marker. Example 2001 rubles: "две тысячи один".
                    Dim _fem = If(_scale = 0, pFeminine, _scales(_scale).EndsWith(";f"))
                    _parts.Insert(0, Group(_g, _fem) & If(_scale = 0, "", " " & Form(_scales(_scale), Plural(_g))))
                End If
                pNumber \= 1000
                _scale += 1
            Loop
            Return String.Join(" ", _parts)
        End Function

        Protected Overrides Function Words(pNumber As Long, pUnit As String) As String
            ' A unit given without ";f" reads masculine; its form follows the whole count, as in
            ' 21 "рубль" and 5 "рублей".
            Return Number(pNumber, pUnit.EndsWith(";f")) & " " & Form(pUnit, Plural(pNumber))
        End Function

        Protected Overrides Function SubWords(pCents As Long, pSub As String) As String
            ' Hundredths are shown as two digits with the sub-unit form for that count, such as
            ' "05 копеек" or "01 копейка".
            Return pCents.ToString("00", CultureInfo.InvariantCulture) & " " & Form(pSub, Plural(pCents))
        End Function
    End Class

End Namespace
