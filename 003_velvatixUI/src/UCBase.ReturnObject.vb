Partial Public Class UCBase
    ''' <summary>The object the part hands back when its window closes: the business object of its arguments.</summary>
    Friend Overridable Function ReturnObject() As Object
        Return _args?.BO
    End Function
End Class
