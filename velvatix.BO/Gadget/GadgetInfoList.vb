' velvatix.BO Gadget: GadgetInfoList, the gadgets kept in the GA4 settings store, read through a cache.

Namespace BO.Gadget

    Partial Public Class GadgetInfoList
        Inherits List(Of GadgetInfo)

        Private Shared ReadOnly _cache As New Dictionary(Of String, GadgetInfo)

        ''' <summary>The gadget's id and owner; the owner is empty when the gadget was never saved.</summary>
        Public Shared Function GetGadgetInfo(pGadgetId As String) As GadgetInfo
            SyncLock _cache
                Dim g As GadgetInfo = Nothing
                If Not _cache.TryGetValue(If(pGadgetId, ""), g) Then
                    g = New GadgetInfo With {.GadgetId = pGadgetId, .Owner = New RFMSCRepository("GA4").ReadLookup(pGadgetId)}
                    _cache(If(pGadgetId, "")) = g
                End If
                Return g
            End SyncLock
        End Function

        ''' <summary>Drops the cache after a gadget's settings were saved.</summary>
        Public Shared Sub InvalidateCache()
            SyncLock _cache
                _cache.Clear()
            End SyncLock
        End Sub
    End Class

End Namespace
