' velvatix.BO Gadget: GadgetInfo, a gadget's entry in the GA4 store (its id and owner).

Namespace BO.Gadget

    Partial Public Class GadgetInfo
        Public Property GadgetId As String = String.Empty
        ''' <summary>The user the gadget's settings are filed under (the lookup of its GA4 key).</summary>
        Public Property Owner As String = String.Empty
    End Class

End Namespace
