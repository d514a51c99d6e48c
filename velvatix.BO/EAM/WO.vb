' velvatix.BO EAM: WO, a work order, as its import part (WOIUC) and the WOI command use it.
Imports System.ComponentModel

Namespace BO.EAM

    ''' <summary>A work order (table "WO", its lines in "WOLine"), imported in mode I (new orders) or U (stored orders updated).</summary>
    Partial Public Class WO
        Inherits ImportDoc

        <DataObjectField(True)>
        Public Property WoNum As Integer
        Public Property Descriptn As String
        Public Property Location As String
        Public Property EquNo As String
        Public Property Supervisor As String
        Public Property WorkType As String
        Public Property JobPlanNo As String
        Public Property PmNum As String
        Public Property CtrNo As String
        Public Property WoNotes As String
        Public Property TargetStartDate As Date?
        Public Property TargComplDate As Date?
        Public Property SchedStart As Date?
        Public Property SchedFinish As Date?
        Public Property ActStart As Date?
        Public Property ActFinishTextBox As Date?

        ''' <summary>The import mode the order was read in: I inserts, U updates.</summary>
        <Browsable(False)>
        Public Property ImportMode As String = "I"

        ''' <summary>An order needs a description; in mode U its number must be stored, in mode I a given number must not be.</summary>
        Protected Overrides Function Check() As List(Of String)
            Dim _errs As New List(Of String)
            If String.IsNullOrEmpty(Descriptn) Then _errs.Add("Descriptn is empty")
            Dim _stored = WoNum <> 0 AndAlso StoredKeys("WO", "WoNum").Contains(CStr(WoNum))
            If ImportMode.ToUpper().Contains("U") Then
                If Not _stored Then _errs.Add(String.Format("Work order {0} is not stored", WoNum))
            ElseIf _stored Then
                _errs.Add(String.Format("Work order {0} is stored already", WoNum))
            End If
            Return _errs
        End Function

        Public Shared Function ImportFromDataTable(pSet As MasterDetailSet, pMode As String) As WOList
            Dim _lst = CType(Read(Of WO)(pSet._master, pSet._detail, "WoNum", New WOList), WOList)
            _lst.ForEach(Sub(w) w.ImportMode = If(pMode, "I"))
            Return _lst
        End Function

        Public Shared Function ImportFromExcelFile(pFileName As String, pMode As String) As WOList
            Return ImportFromDataTable(ReadExcel(pFileName), pMode)
        End Function

        Friend Shared Function PostDocs(pList As WOList) As List(Of String)
            Return Post(pList, "WO", "WoNum")
        End Function
    End Class

End Namespace
