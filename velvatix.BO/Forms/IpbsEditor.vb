' velvatix.BO Forms: IpbsEditor as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.Forms

    Public Interface IpbsEditor
    End Interface

End Namespace
