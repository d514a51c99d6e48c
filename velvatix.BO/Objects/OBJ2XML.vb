' velvatix.BO core: OBJ2XML as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    Partial Public Class OBJ2XML

        Public Sub New()
        End Sub

        Public Shared Function DoConvert(ParamArray args As Object()) As Object
            Throw New NotImplementedException("OBJ2XML.DoConvert: do convert")
        End Function
    End Class

End Namespace
