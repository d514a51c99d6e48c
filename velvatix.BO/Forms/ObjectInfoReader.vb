' velvatix.BO Forms: ObjectInfoReader as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.Forms

    Partial Public Class ObjectInfoReader

        Public Sub New()
        End Sub

        Public Sub New(arg0 As Object, ParamArray args As Object())
            Throw New NotImplementedException("ObjectInfoReader: building a object info reader from given values")
        End Sub

        Public Property GetGridInfos As Object

        Public Property GetSingleFieldInfos As Object
    End Class

End Namespace
