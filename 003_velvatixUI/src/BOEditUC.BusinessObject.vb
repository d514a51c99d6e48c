Partial Class BOEditUC
    ''' <summary>The edited object as a Csla business object (for IsSavable and its broken rules), or Nothing.</summary>
    Friend Function GetBusinessObject() As Csla.Core.BusinessBase
        Return TryCast(_bo, Csla.Core.BusinessBase)
    End Function

    ''' <summary>The edited (or created) object is what the hosting window returns.</summary>
    Friend Overrides Function ReturnObject() As Object
        Return _bo
    End Function
End Class
