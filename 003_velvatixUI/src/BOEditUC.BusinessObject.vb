Partial Class BOEditUC
    ''' <summary>The edited object as a Csla business object (for IsSavable and its broken rules), or Nothing.</summary>
    Friend Function GetBusinessObject() As Csla.Core.BusinessBase
        Return TryCast(_bo, Csla.Core.BusinessBase)
    End Function
End Class
