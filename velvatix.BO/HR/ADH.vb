' velvatix.BO HR: ADH, an employee's advance, as its import part (ADHIUC) and the ADHI command use it.
Imports System.ComponentModel

Namespace BO.HR

    ''' <summary>An employee's advance (table "ADH", its expense lines in "ADHLine"), imported from Excel or a master/detail set.</summary>
    Partial Public Class ADH
        Inherits ImportDoc

        <DataObjectField(True)>
        Public Property AdvNo As Integer
        Public Property AdvDate As Date?
        Public Property Period As String
        Public Property EmplCode As String
        Public Property ReceivedBy As String
        Public Property Purpose As String
        Public Property ApprovedBy As String
        Public Property ApprovedDate As Date?
        Public Property SubmitBy As String
        Public Property SubmitDate As Date?
        Public Property VerifiedBy As String
        Public Property VerifiedDate As Date?
        Public Property TxnAmount As Decimal
        Public Property Value1 As Decimal
        Public Property Value2 As Decimal
        Public Property Value3 As Decimal
        Public Property Value4 As Decimal
        Public Property Value5 As Decimal
        Public Property ExtDesc1 As String
        Public Property ExtDesc2 As String
        Public Property ExtDesc3 As String

        ''' <summary>An advance needs a stored employee, a date and an amount; a numbered one must not be posted already.</summary>
        Protected Overrides Function Check() As List(Of String)
            Dim _errs As New List(Of String)
            If String.IsNullOrEmpty(EmplCode) OrElse Not EMPInfoList.GetEMPInfoList().Any(Function(e) String.Equals(e.EmplCode, EmplCode, StringComparison.OrdinalIgnoreCase)) Then _errs.Add(String.Format("Unknown employee '{0}'", EmplCode))
            If Not AdvDate.HasValue Then _errs.Add("AdvDate is empty")
            If TxnAmount <= 0 Then _errs.Add("TxnAmount must be positive")
            If AdvNo <> 0 AndAlso StoredKeys("ADH", "AdvNo").Contains(CStr(AdvNo)) Then _errs.Add(String.Format("Advance {0} is posted already", AdvNo))
            Return _errs
        End Function

        Public Shared Function ImportFromDataTable(pMaster As DataTable, pDetail As DataTable) As ADHList
            Return CType(Read(Of ADH)(pMaster, pDetail, "AdvNo", New ADHList), ADHList)
        End Function

        ''' <summary>The workbook's first mapping data group gives the advances, the second their lines.</summary>
        Public Shared Function ImportFromExcelFile(pFileName As String) As ADHList
            Dim _set = ReadExcel(pFileName)
            Return ImportFromDataTable(_set._master, _set._detail)
        End Function
    End Class

End Namespace
