' velvatix.BO Apps: APPSInfo as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.Apps

    Partial Public Class APPSInfo

        Public Sub New()
        End Sub

        Public Property AppCode As Object

        Public Property BackColor As Object

        Public Property Category As Object

        Public Property Code As Object

        Public Property Command As Object

        Public Property CurrentVersion As Object

        Public Property ForeColor As Object

        Public Property TileSize As Object

        Public Property Title As Object
    End Class

End Namespace
