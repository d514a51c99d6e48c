' velvatix.BO Apps: Setting as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.Apps

    Partial Public Class Setting

        Public Sub New()
        End Sub

        Public Shared Function SaveSetting(ParamArray args As Object()) As Object
            Throw New NotImplementedException("Setting.SaveSetting: save setting")
        End Function
    End Class

End Namespace
