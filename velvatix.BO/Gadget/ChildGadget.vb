' velvatix.BO Gadget: ChildGadget as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.Gadget

    Partial Public Class ChildGadget

        Public Property GadgetId As String

        Public Property GadgetType As String
    End Class

End Namespace
