' Exposes a set of custom spreadsheet functions to the DevExpress spreadsheet engine, each as a
' small class deriving from BaseCustomFunction. Every class does two things. Its constructor fills
' the inherited functionParameters field with a ParameterInfo array that sets how many arguments a
' formula may pass and which of them may be left out. Its Evaluate hands the argument array
' straight to a matching implementation class in velvatix.BO and returns whatever that object
' produces. The arity declared here and the logic in each BO class must be kept in step by hand,
' because nothing in these classes checks one against the other.
Namespace Spread
''' <summary>
'''  So lan cat QNT
''' </summary>
Public Class QNT
    Inherits BaseCustomFunction

    ''' <summary>
    ''' Declares a single argument marked Optional, so a formula may call this function with one
    ''' argument or none, and the BO implementation has to handle the call where it is left out.
    ''' </summary>
    Public Sub New()
        Me.functionParameters = New DevExpress.Spreadsheet.Functions.ParameterInfo() { _
            New DevExpress.Spreadsheet.Functions.ParameterInfo(DevExpress.Spreadsheet.Functions.ParameterType.Value, DevExpress.Spreadsheet.Functions.ParameterAttributes.Optional _
            ) _
        }
    End Sub
    ''' <summary>
    ''' A new implementation object is built on every evaluation and args is passed through
    ''' untouched, so nothing computed for one cell carries over to the next. Any exception thrown
    ''' by the implementation is not caught here and reaches whoever called Evaluate.
    ''' </summary>
    Public Overrides Function Evaluate(ByVal args() As Object) As Object
        Dim objFct As New velvatix.BO.QNT_Imp
        Return objFct.Evaluate(args)
    End Function
End Class

''' <summary>
'''  Ngay dau tuan 
''' </summary>
Public Class YEF
    Inherits BaseCustomFunction

    ''' <summary>
    ''' Same layout as QNT: one optional value argument, so zero or one argument is accepted.
    ''' </summary>
    Public Sub New()
        Me.functionParameters = New DevExpress.Spreadsheet.Functions.ParameterInfo() { _
            New DevExpress.Spreadsheet.Functions.ParameterInfo(DevExpress.Spreadsheet.Functions.ParameterType.Value, DevExpress.Spreadsheet.Functions.ParameterAttributes.Optional _
            )}
    End Sub
    ''' <summary>
    ''' The returned object is passed back as is, so its type is decided entirely by YEF_Imp.
    ''' </summary>
    Public Overrides Function Evaluate(ByVal args() As Object) As Object
        Dim objFct As New velvatix.BO.YEF_Imp
        Return objFct.Evaluate(args)
    End Function
End Class

''' <summary>
'''  Ngay cuoi tuan
''' </summary>
Public Class YH
    Inherits BaseCustomFunction

    ''' <summary>
    ''' Mirrors YEF with a single optional argument; keep the two in step if one of them gains a
    ''' parameter.
    ''' </summary>
    Public Sub New()
        Me.functionParameters = New DevExpress.Spreadsheet.Functions.ParameterInfo() { _
            New DevExpress.Spreadsheet.Functions.ParameterInfo(DevExpress.Spreadsheet.Functions.ParameterType.Value, DevExpress.Spreadsheet.Functions.ParameterAttributes.Optional _
            )}
    End Sub
    Public Overrides Function Evaluate(ByVal args() As Object) As Object
        Dim objFct As New velvatix.BO.YH_Imp
        Return objFct.Evaluate(args)
    End Function
End Class

''' <summary>
'''  Lay du lieu tu ngay cu the - theo cachh thuc
''' </summary>
Public Class STime
    Inherits BaseCustomFunction

    ''' <summary>
    ''' The required argument is listed first and the optional one last, so a valid call supplies at
    ''' least the first and may omit only the trailing one.
    ''' </summary>
    Public Sub New()
        Me.functionParameters = New DevExpress.Spreadsheet.Functions.ParameterInfo() { _
            New DevExpress.Spreadsheet.Functions.ParameterInfo(DevExpress.Spreadsheet.Functions.ParameterType.Value, DevExpress.Spreadsheet.Functions.ParameterAttributes.Required), _
            New DevExpress.Spreadsheet.Functions.ParameterInfo(DevExpress.Spreadsheet.Functions.ParameterType.Value, DevExpress.Spreadsheet.Functions.ParameterAttributes.Optional)}
    End Sub
    Public Overrides Function Evaluate(ByVal args() As Object) As Object
        Dim objFct As New velvatix.BO.STime_Imp
        Return objFct.Evaluate(args)
    End Function
End Class

''' <summary>
'''  Quyet dinh don vi tg tang hay giam
''' </summary>
Public Class DateOffset
    Inherits BaseCustomFunction

    ''' <summary>
    ''' One required argument followed by one optional argument, the same shape as STime and SDate.
    ''' </summary>
    Public Sub New()
        Me.functionParameters = New DevExpress.Spreadsheet.Functions.ParameterInfo() { _
            New DevExpress.Spreadsheet.Functions.ParameterInfo(DevExpress.Spreadsheet.Functions.ParameterType.Value, DevExpress.Spreadsheet.Functions.ParameterAttributes.Required), _
            New DevExpress.Spreadsheet.Functions.ParameterInfo(DevExpress.Spreadsheet.Functions.ParameterType.Value, DevExpress.Spreadsheet.Functions.ParameterAttributes.Optional)}
    End Sub
    Public Overrides Function Evaluate(ByVal args() As Object) As Object
        Dim objFct As New velvatix.BO.DATEOFFSET_Imp
        Return objFct.Evaluate(args)
    End Function
End Class

''' <summary>
'''  Chon ngay
''' </summary>
Public Class SDate
    Inherits BaseCustomFunction

    ''' <summary>
    ''' Required-then-optional order again, so a formula passes one or two arguments.
    ''' </summary>
    Public Sub New()
        Me.functionParameters = New DevExpress.Spreadsheet.Functions.ParameterInfo() { _
            New DevExpress.Spreadsheet.Functions.ParameterInfo(DevExpress.Spreadsheet.Functions.ParameterType.Value, DevExpress.Spreadsheet.Functions.ParameterAttributes.Required), _
            New DevExpress.Spreadsheet.Functions.ParameterInfo(DevExpress.Spreadsheet.Functions.ParameterType.Value, DevExpress.Spreadsheet.Functions.ParameterAttributes.Optional)}
    End Sub
    Public Overrides Function Evaluate(ByVal args() As Object) As Object
        Dim objFct As New velvatix.BO.SDate_Imp
        Return objFct.Evaluate(args)
    End Function
End Class

''' <summary>
'''  Lay so ngay giua 2 ngay
''' </summary>
Public Class DayDiff
    Inherits BaseCustomFunction

    ''' <summary>
    ''' Both arguments are Required, so the implementation is only meant to be reached with two
    ''' values.
    ''' </summary>
    Public Sub New()
        Me.functionParameters = New DevExpress.Spreadsheet.Functions.ParameterInfo() { _
            New DevExpress.Spreadsheet.Functions.ParameterInfo(DevExpress.Spreadsheet.Functions.ParameterType.Value, DevExpress.Spreadsheet.Functions.ParameterAttributes.Required), _
            New DevExpress.Spreadsheet.Functions.ParameterInfo(DevExpress.Spreadsheet.Functions.ParameterType.Value, DevExpress.Spreadsheet.Functions.ParameterAttributes.Required)}
    End Sub
    Public Overrides Function Evaluate(ByVal args() As Object) As Object
        Dim objFct As New velvatix.BO.DayDiff_Imp
        Return objFct.Evaluate(args)
    End Function
End Class

''' <summary>
'''  Lay so ngay trong 1 khoang thoi gian xac dinh (giao boi)
''' </summary>
Public Class DayIntersect
    Inherits BaseCustomFunction

    ''' <summary>
    ''' Four required arguments are passed on in the order the formula gives them. The constructor
    ''' fixes only their count and optionality, so how the four values pair up is left to
    ''' DayIntersect_Imp.
    ''' </summary>
    Public Sub New()
        Me.functionParameters = New DevExpress.Spreadsheet.Functions.ParameterInfo() { _
            New DevExpress.Spreadsheet.Functions.ParameterInfo(DevExpress.Spreadsheet.Functions.ParameterType.Value, DevExpress.Spreadsheet.Functions.ParameterAttributes.Required), _
            New DevExpress.Spreadsheet.Functions.ParameterInfo(DevExpress.Spreadsheet.Functions.ParameterType.Value, DevExpress.Spreadsheet.Functions.ParameterAttributes.Required), _
            New DevExpress.Spreadsheet.Functions.ParameterInfo(DevExpress.Spreadsheet.Functions.ParameterType.Value, DevExpress.Spreadsheet.Functions.ParameterAttributes.Required), _
            New DevExpress.Spreadsheet.Functions.ParameterInfo(DevExpress.Spreadsheet.Functions.ParameterType.Value, DevExpress.Spreadsheet.Functions.ParameterAttributes.Required)}
    End Sub
    Public Overrides Function Evaluate(ByVal args() As Object) As Object
        Dim objFct As New velvatix.BO.DayIntersect_Imp
        Return objFct.Evaluate(args)
    End Function
End Class

''' <summary>
'''  Lay so ngay lam viec/1 khoang thoi gian xac dinh (giao boi)
''' </summary>
Public Class WDayIntersect
    Inherits BaseCustomFunction

    ''' <summary>
    ''' Uses the same four-required layout as DayIntersect. Changing one of them without the other
    ''' would make the two functions accept different argument counts.
    ''' </summary>
    Public Sub New()
        Me.functionParameters = New DevExpress.Spreadsheet.Functions.ParameterInfo() { _
            New DevExpress.Spreadsheet.Functions.ParameterInfo(DevExpress.Spreadsheet.Functions.ParameterType.Value, DevExpress.Spreadsheet.Functions.ParameterAttributes.Required), _
            New DevExpress.Spreadsheet.Functions.ParameterInfo(DevExpress.Spreadsheet.Functions.ParameterType.Value, DevExpress.Spreadsheet.Functions.ParameterAttributes.Required), _
            New DevExpress.Spreadsheet.Functions.ParameterInfo(DevExpress.Spreadsheet.Functions.ParameterType.Value, DevExpress.Spreadsheet.Functions.ParameterAttributes.Required), _
            New DevExpress.Spreadsheet.Functions.ParameterInfo(DevExpress.Spreadsheet.Functions.ParameterType.Value, DevExpress.Spreadsheet.Functions.ParameterAttributes.Required)}
    End Sub
    Public Overrides Function Evaluate(ByVal args() As Object) As Object
        Dim objFct As New velvatix.BO.WDayIntersect_Imp
        Return objFct.Evaluate(args)
    End Function
End Class

''' <summary>
'''  Chuoi gia tri theo dinh dang - Khong phu thuoc ngon ngu du lieu cu en-US
''' </summary>
Public Class SValue
    Inherits BaseCustomFunction

    ''' <summary>
    ''' Two required then two optional, so a formula may pass two, three or four arguments. The
    ''' optional pair must stay after the required pair so that only trailing arguments can be
    ''' omitted.
    ''' </summary>
    Public Sub New()
        Me.functionParameters = New DevExpress.Spreadsheet.Functions.ParameterInfo() { _
            New DevExpress.Spreadsheet.Functions.ParameterInfo(DevExpress.Spreadsheet.Functions.ParameterType.Value, DevExpress.Spreadsheet.Functions.ParameterAttributes.Required), _
            New DevExpress.Spreadsheet.Functions.ParameterInfo(DevExpress.Spreadsheet.Functions.ParameterType.Value, DevExpress.Spreadsheet.Functions.ParameterAttributes.Required), _
            New DevExpress.Spreadsheet.Functions.ParameterInfo(DevExpress.Spreadsheet.Functions.ParameterType.Value, DevExpress.Spreadsheet.Functions.ParameterAttributes.Optional), _
            New DevExpress.Spreadsheet.Functions.ParameterInfo(DevExpress.Spreadsheet.Functions.ParameterType.Value, DevExpress.Spreadsheet.Functions.ParameterAttributes.Optional)}
    End Sub
    Public Overrides Function Evaluate(ByVal args() As Object) As Object
        Dim objFct As New velvatix.BO.SValue_Imp
        Return objFct.Evaluate(args)
    End Function
End Class

''' <summary>
'''   Lay cac ban ghi cua bang theo dinh dang cu the (phan cach boi dau ,)
''' </summary>
Public Class TT_XLB_EB
    Inherits BaseCustomFunction

    ''' <summary>
    ''' The parameter list is built in a loop rather than written out because it is long. It holds 2
    ''' required entries followed by 101 optional ones, so the function accepts from 2 up to 103
    ''' arguments.
    ''' </summary>
    Public Sub New()
        Dim lstParams As New List(Of DevExpress.Spreadsheet.Functions.ParameterInfo)

        lstParams.Add(New DevExpress.Spreadsheet.Functions.ParameterInfo(DevExpress.Spreadsheet.Functions.ParameterType.Value, DevExpress.Spreadsheet.Functions.ParameterAttributes.Required))
        lstParams.Add(New DevExpress.Spreadsheet.Functions.ParameterInfo(DevExpress.Spreadsheet.Functions.ParameterType.Value, DevExpress.Spreadsheet.Functions.ParameterAttributes.Required))
        ' VB loop bounds are inclusive, so 0 To 100 runs 101 times, not 100. Raising the upper
        ' bound by n raises the maximum argument count by n.
        For i As Integer = 0 To 100
            lstParams.Add(New DevExpress.Spreadsheet.Functions.ParameterInfo(DevExpress.Spreadsheet.Functions.ParameterType.Value, DevExpress.Spreadsheet.Functions.ParameterAttributes.Optional))
        Next
        ' ToArray turns the list into the array type the inherited field holds. The list is not
        ' used after this line.
        Me.functionParameters = lstParams.ToArray()
    End Sub
    Public Overrides Function Evaluate(ByVal args() As Object) As Object
        Dim objFct As New velvatix.BO.TT_XLB_EB_Imp
        Return objFct.Evaluate(args)
    End Function
End Class

''' <summary>
'''  Doc tien (EN)
''' </summary>
Public Class Read_EN
    Inherits BaseCustomFunction

    ''' <summary>
    ''' Three required arguments; every one must be present in the formula.
    ''' </summary>
    Public Sub New()
        Me.functionParameters = New DevExpress.Spreadsheet.Functions.ParameterInfo() { _
            New DevExpress.Spreadsheet.Functions.ParameterInfo(DevExpress.Spreadsheet.Functions.ParameterType.Value, DevExpress.Spreadsheet.Functions.ParameterAttributes.Required), _
                   New DevExpress.Spreadsheet.Functions.ParameterInfo(DevExpress.Spreadsheet.Functions.ParameterType.Value, DevExpress.Spreadsheet.Functions.ParameterAttributes.Required), _
                   New DevExpress.Spreadsheet.Functions.ParameterInfo(DevExpress.Spreadsheet.Functions.ParameterType.Value, DevExpress.Spreadsheet.Functions.ParameterAttributes.Required)}
    End Sub
    Public Overrides Function Evaluate(ByVal args() As Object) As Object
        Dim objFct As New velvatix.BO.Read_EN_Imp
        Return objFct.Evaluate(args)
    End Function
End Class

''' <summary>
''' Doc tien (VN)
''' </summary>
Public Class Read_VN
    Inherits BaseCustomFunction

    ''' <summary>
    ''' Identical signature to Read_EN, so the Read_ functions share one call shape and differ only
    ''' in the implementation class they delegate to.
    ''' </summary>
    Public Sub New()
        Me.functionParameters = New DevExpress.Spreadsheet.Functions.ParameterInfo() { _
            New DevExpress.Spreadsheet.Functions.ParameterInfo(DevExpress.Spreadsheet.Functions.ParameterType.Value, DevExpress.Spreadsheet.Functions.ParameterAttributes.Required), _
                   New DevExpress.Spreadsheet.Functions.ParameterInfo(DevExpress.Spreadsheet.Functions.ParameterType.Value, DevExpress.Spreadsheet.Functions.ParameterAttributes.Required), _
                   New DevExpress.Spreadsheet.Functions.ParameterInfo(DevExpress.Spreadsheet.Functions.ParameterType.Value, DevExpress.Spreadsheet.Functions.ParameterAttributes.Required)}
    End Sub
    Public Overrides Function Evaluate(ByVal args() As Object) As Object
        Dim objFct As New velvatix.BO.Read_VN_Imp
        Return objFct.Evaluate(args)
    End Function
End Class

''' <summary>
''' Doc tien (RU)
''' </summary>
Public Class Read_RU
    Inherits BaseCustomFunction

    ''' <summary>
    ''' Same three-required layout as Read_EN and Read_VN; a change to one signature should be
    ''' copied to the others if they are to stay interchangeable.
    ''' </summary>
    Public Sub New()
        Me.functionParameters = New DevExpress.Spreadsheet.Functions.ParameterInfo() { _
            New DevExpress.Spreadsheet.Functions.ParameterInfo(DevExpress.Spreadsheet.Functions.ParameterType.Value, DevExpress.Spreadsheet.Functions.ParameterAttributes.Required), _
                   New DevExpress.Spreadsheet.Functions.ParameterInfo(DevExpress.Spreadsheet.Functions.ParameterType.Value, DevExpress.Spreadsheet.Functions.ParameterAttributes.Required), _
                   New DevExpress.Spreadsheet.Functions.ParameterInfo(DevExpress.Spreadsheet.Functions.ParameterType.Value, DevExpress.Spreadsheet.Functions.ParameterAttributes.Required)}
    End Sub
    Public Overrides Function Evaluate(ByVal args() As Object) As Object
        Dim objFct As New velvatix.BO.Read_RU_Imp
        Return objFct.Evaluate(args)
    End Function
End Class

Public Class Week
    Inherits BaseCustomFunction

    ''' <summary>
    ''' The first entry uses the one-argument ParameterInfo constructor and so takes the library's
    ''' default attribute, where the classes above spell Required out. It is followed by two
    ''' optional entries, giving one to three arguments.
    ''' </summary>
    Public Sub New()
        Me.functionParameters = New DevExpress.Spreadsheet.Functions.ParameterInfo() _
          {
            New DevExpress.Spreadsheet.Functions.ParameterInfo(DevExpress.Spreadsheet.Functions.ParameterType.Value), _
            New DevExpress.Spreadsheet.Functions.ParameterInfo(DevExpress.Spreadsheet.Functions.ParameterType.Value, _
                                                               DevExpress.Spreadsheet.Functions.ParameterAttributes.Optional), _
            New DevExpress.Spreadsheet.Functions.ParameterInfo(DevExpress.Spreadsheet.Functions.ParameterType.Value, _
                                                               DevExpress.Spreadsheet.Functions.ParameterAttributes.Optional) _
          }

    End Sub

    ''' <summary>
    ''' Delegates to Week_Imp exactly as the other classes do, with a fresh instance per call.
    ''' </summary>
    Public Overrides Function Evaluate(ByVal args() As Object) As Object
        Dim objFct As New velvatix.BO.Week_Imp
        Return objFct.Evaluate(args)
    End Function
End Class

Public Class WeekStart
    Inherits BaseCustomFunction

    ''' <summary>
    ''' A single argument declared without an explicit attribute, so its optionality is whatever the
    ''' library default is.
    ''' </summary>
    Public Sub New()
        Me.functionParameters = New DevExpress.Spreadsheet.Functions.ParameterInfo() _
          {
            New DevExpress.Spreadsheet.Functions.ParameterInfo(DevExpress.Spreadsheet.Functions.ParameterType.Value) _
          }

    End Sub

    ''' <summary>
    ''' Passes the one-element argument array to WeekStart_Imp and returns its result unchanged.
    ''' </summary>
    Public Overrides Function Evaluate(ByVal args() As Object) As Object
        Dim objFct As New velvatix.BO.WeekStart_Imp
        Return objFct.Evaluate(args)
    End Function
End Class

Public Class WeekEnd
    Inherits BaseCustomFunction

    ''' <summary>
    ''' Same single default-attribute argument as WeekStart; the two classes differ only in the
    ''' implementation they call.
    ''' </summary>
    Public Sub New()
        Me.functionParameters = New DevExpress.Spreadsheet.Functions.ParameterInfo() _
          {
            New DevExpress.Spreadsheet.Functions.ParameterInfo(DevExpress.Spreadsheet.Functions.ParameterType.Value) _
          }

    End Sub

    Public Overrides Function Evaluate(ByVal args() As Object) As Object
        Dim objFct As New velvatix.BO.WeekEnd_Imp
        Return objFct.Evaluate(args)
    End Function
End Class

Public Class WDateOffset
    Inherits BaseCustomFunction

    ''' <summary>
    ''' Two arguments, both using the default attribute, so neither is marked Optional here.
    ''' </summary>
    Public Sub New()
        Me.functionParameters = New DevExpress.Spreadsheet.Functions.ParameterInfo() _
           {
               New DevExpress.Spreadsheet.Functions.ParameterInfo(DevExpress.Spreadsheet.Functions.ParameterType.Value), _
               New DevExpress.Spreadsheet.Functions.ParameterInfo(DevExpress.Spreadsheet.Functions.ParameterType.Value) _
           }
    End Sub
    ''' <summary>
    ''' The two values reach WDateOffset_Imp in formula order, so swapping them in a formula changes
    ''' what the implementation receives.
    ''' </summary>
    Public Overrides Function Evaluate(ByVal args() As Object) As Object
        Dim objFct As New velvatix.BO.WDateOffset_Imp
        Return objFct.Evaluate(args)
    End Function
End Class

Public Class IsWorkingDay
    Inherits BaseCustomFunction

    Public Sub New()
        ' One argument with the default attribute, matching IsWeekEnd and IsHoliday, so the three
        ' test functions share one signature.
        Me.functionParameters = New DevExpress.Spreadsheet.Functions.ParameterInfo() _
           {
             New DevExpress.Spreadsheet.Functions.ParameterInfo(DevExpress.Spreadsheet.Functions.ParameterType.Value)
           }

    End Sub

    ''' <summary>
    ''' Whatever IsWorkingDay_Imp returns goes back to the spreadsheet without conversion.
    ''' </summary>
    Public Overrides Function Evaluate(ByVal args() As Object) As Object
        Dim objFct As New velvatix.BO.IsWorkingDay_Imp
        Return objFct.Evaluate(args)
    End Function
End Class

Public Class IsWeekEnd
    Inherits BaseCustomFunction

    Public Sub New()
        ' Single default-attribute argument, the same as IsWorkingDay.
        Me.functionParameters = New DevExpress.Spreadsheet.Functions.ParameterInfo() _
           {
            New DevExpress.Spreadsheet.Functions.ParameterInfo(DevExpress.Spreadsheet.Functions.ParameterType.Value) _
           }
    End Sub

    Public Overrides Function Evaluate(ByVal args() As Object) As Object
        Dim objFct As New velvatix.BO.IsWeekEnd_Imp
        Return objFct.Evaluate(args)
    End Function
End Class

Public Class IsHoliday
    Inherits BaseCustomFunction

    Public Sub New()
        ' Single default-attribute argument, the last of the three one-argument test functions.
        Me.functionParameters = New DevExpress.Spreadsheet.Functions.ParameterInfo() _
           {
            New DevExpress.Spreadsheet.Functions.ParameterInfo(DevExpress.Spreadsheet.Functions.ParameterType.Value) _
           }
    End Sub

    ''' <summary>
    ''' As with every class here, the implementation object lives only for this call, and its result
    ''' is returned as is.
    ''' </summary>
    Public Overrides Function Evaluate(ByVal args() As Object) As Object
        Dim objFct As New velvatix.BO.IsHoliday_Imp
        Return objFct.Evaluate(args)
    End Function
End Class
End Namespace
