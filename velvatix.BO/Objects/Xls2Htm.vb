' velvatix.BO core: Xls2Htm as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class Xls2Htm

        Public Sub New()
        End Sub

        Public Sub New(arg0 As Object, ParamArray args As Object())
            Throw New NotImplementedException("Xls2Htm: building a xls2 htm from given values")
        End Sub

        Public Function BuildHtmlForm(ParamArray args As Object()) As Object
            Throw New NotImplementedException("Xls2Htm.BuildHtmlForm: build html form")
        End Function
    End Class

End Namespace
