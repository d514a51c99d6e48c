' velvatix.BO core: GridExCol as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class GridExCol

        Public Sub New()
        End Sub

        Public Sub New(ParamArray args As Object())
            Throw New NotImplementedException("GridExCol: building a grid ex col from given values")
        End Sub

        Public Property Caption As Object

        Public Property CaptionKey As Object

        Public Property Editable As Object

        Public Property Far As Object

        Public Property FormatString As Object

        Public Property HavingIcon As Object

        Public Property Hide As Object

        Public Property Name As Object

        Public Property NotUsed As Object

        Public Property Position As Object

        Public Property _agregate As Object

        Public Property _colorBG As Object
    End Class

End Namespace
