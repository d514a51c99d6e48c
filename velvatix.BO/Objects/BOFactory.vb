' velvatix.BO core: BOFactory as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class BOFactory

        Public Sub New()
        End Sub

        Public Sub New(arg0 As Object, ParamArray args As Object())
            Throw New NotImplementedException("BOFactory: building a bofactory from given values")
        End Sub

        Public Shared Function ApplyPreset(ParamArray args As Object()) As Object
            Throw New NotImplementedException("BOFactory.ApplyPreset: apply preset")
        End Function

        Public Shared Function CreateNewIfNotExists(ParamArray args As Object()) As Object
            Throw New NotImplementedException("BOFactory.CreateNewIfNotExists: create new if not exists")
        End Function

        Public Shared Function CreateSampleObj(ParamArray args As Object()) As Object
            Throw New NotImplementedException("BOFactory.CreateSampleObj: create sample obj")
        End Function

        Public Shared Function GetKeys(ParamArray args As Object()) As Object
            Throw New NotImplementedException("BOFactory.GetKeys: get keys")
        End Function

        Public Shared Function NewBO(ParamArray args As Object()) As Object
            Throw New NotImplementedException("BOFactory.NewBO: new bo")
        End Function

        Public Shared Function Obj2Dictionary(ParamArray args As Object()) As Object
            Throw New NotImplementedException("BOFactory.Obj2Dictionary: obj2 dictionary")
        End Function

        Public Shared Function Obj2Dictionary_Obj(ParamArray args As Object()) As Object
            Throw New NotImplementedException("BOFactory.Obj2Dictionary_Obj: obj2 dictionary obj")
        End Function
    End Class

End Namespace
