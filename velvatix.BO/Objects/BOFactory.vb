' velvatix.BO core: BOFactory as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class BOFactory

        Public Sub New()
        End Sub

        Public Sub New(ParamArray args As Object())
            Throw New NotImplementedException("BOFactory: building a bofactory from given values")
        End Sub

        Public Shared Function CreateSampleObj(ParamArray args As Object()) As Object
            Throw New NotImplementedException("BOFactory.CreateSampleObj: create sample obj")
        End Function

        Public Shared Function GetKeys(ParamArray args As Object()) As Object
            Throw New NotImplementedException("BOFactory.GetKeys: get keys")
        End Function

        Public Shared Function Obj2Dictionary(ParamArray args As Object()) As Object
            Throw New NotImplementedException("BOFactory.Obj2Dictionary: obj2 dictionary")
        End Function
    End Class

End Namespace
