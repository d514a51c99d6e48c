Imports System.Runtime.CompilerServices

Namespace Dashboard
    Friend Module GadgetDataRange
        ''' <summary>
        ''' The workbook range a data gadget reads: its display range, else the range named after its query (the report
        ''' built from a query names its range after the query id).
        ''' </summary>
        <Extension()>
        Friend Function DataRange(pGadget As UCGadget) As String
            Return If(String.IsNullOrWhiteSpace(pGadget._displayRange), pGadget._qdID, pGadget._displayRange)
        End Function
    End Module
End Namespace
