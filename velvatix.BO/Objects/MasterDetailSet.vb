' velvatix.BO core: MasterDetailSet as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class MasterDetailSet

        Public Sub New()
        End Sub

        Public Sub New(ParamArray args As Object())
            Throw New NotImplementedException("MasterDetailSet: building a master detail set from given values")
        End Sub

        Public Property _detail As Object

        Public Property _master As Object
    End Class

End Namespace
