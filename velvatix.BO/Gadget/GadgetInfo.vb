' velvatix.BO Gadget: GadgetInfo as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.Gadget

    Partial Public Class GadgetInfo

        Public Sub New()
        End Sub

        Public Sub New(arg0 As Object, ParamArray args As Object())
            Throw New NotImplementedException("GadgetInfo: building a gadget info from given values")
        End Sub

        Public Property Owner As Object
    End Class

End Namespace
