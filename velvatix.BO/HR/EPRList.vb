' velvatix.BO HR: EPRList, the payroll records the EPI import command (UCBase) reads and posts.
Imports System.ComponentModel

Namespace BO.HR

    ''' <summary>The payroll records of an import, one per row of the source table.</summary>
    Partial Public Class EPRList
        Inherits List(Of EPR)

        Public Sub New()
        End Sub

        ''' <summary>One payroll record per row (columns named as EPR's fields).</summary>
        Public Shared Function Import(pData As DataTable) As EPRList
            Return EPR.ReadRecords(pData)
        End Function

        ''' <summary>Posts the valid records to the data store (table "EPR"); returns how many were posted.</summary>
        Public Function PostRevision() As Integer
            Return EPR.PostRecords(Me)
        End Function
    End Class

    ''' <summary>An employee's payroll record: the amount of a pay item in a period.</summary>
    Partial Public Class EPR
        Inherits ImportDoc

        <DataObjectField(True)>
        Public Property EprNo As Integer
        Public Property EmplCode As String
        Public Property Period As String
        Public Property PayItem As String
        Public Property Amount As Decimal
        Public Property Notes As String

        ''' <summary>A record needs a stored employee, a period and a pay item.</summary>
        Protected Overrides Function Check() As List(Of String)
            Dim _errs As New List(Of String)
            If String.IsNullOrEmpty(EmplCode) OrElse Not EMPInfoList.GetEMPInfoList().Any(Function(e) String.Equals(e.EmplCode, EmplCode, StringComparison.OrdinalIgnoreCase)) Then _errs.Add(String.Format("Unknown employee '{0}'", EmplCode))
            If String.IsNullOrEmpty(Period) Then _errs.Add("Period is empty")
            If String.IsNullOrEmpty(PayItem) Then _errs.Add("PayItem is empty")
            Return _errs
        End Function

        Friend Shared Function ReadRecords(pData As DataTable) As EPRList
            Return CType(Read(Of EPR)(pData, Nothing, "EprNo", New EPRList), EPRList)
        End Function

        Friend Shared Function PostRecords(pList As EPRList) As Integer
            Return Post(pList, "EPR", "EprNo").Count
        End Function
    End Class

End Namespace
