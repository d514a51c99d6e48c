' velvatix.BO LA: NA as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.
Imports System.ComponentModel

Namespace BO.LA

    ''' <summary>
    ''' A nominal (ledger) account kept in data-store table "NA": code (key), description, type, currency and a
    ''' suspended flag. A business object edited by BOEditUC: it checks its rules and saves itself.
    ''' </summary>
    Partial Public Class NA
        Inherits Csla.Core.BusinessBase
        Implements IGenPartObject
        Private Const TableName As String = "NA"
        Private _stored As String

        <DataObjectField(True)> Public Property AccntCode As String = String.Empty
        Public Property Descriptn As String = String.Empty
        Public Property AccntType As String = String.Empty
        Public Property Currency As String = String.Empty
        Public Property Suspended As Boolean

        Public Sub New()
        End Sub

        ''' <summary>The commands the edit part offers for an account (besides Save).</summary>
        Public Property myCommands As Object = New String() {"Create"} Implements IGenPartObject.myCommands

        Private Function Values() As String
            Return String.Join("|", AccntCode, Descriptn, AccntType, Currency, Suspended)
        End Function

        ''' <summary>Changed since it was read (a new one always counts as changed).</summary>
        Public Overrides ReadOnly Property IsDirty As Boolean
            Get
                Return IsNew OrElse Values() <> _stored
            End Get
        End Property

        Protected Overrides Sub CheckRules()
            BrokenRulesCollection.Clear()
            If String.IsNullOrWhiteSpace(AccntCode) Then BrokenRulesCollection.Add(New Csla.Validation.BrokenRule("Required", "AccntCode is required", "AccntCode", Csla.Validation.RuleSeverity.Error))
            If String.IsNullOrWhiteSpace(Descriptn) Then BrokenRulesCollection.Add(New Csla.Validation.BrokenRule("Required", "Descriptn is required", "Descriptn", Csla.Validation.RuleSeverity.Error))
            If IsNew AndAlso Not String.IsNullOrWhiteSpace(AccntCode) AndAlso Find(Load(), AccntCode) IsNot Nothing Then BrokenRulesCollection.Add(New Csla.Validation.BrokenRule("Unique", String.Format("Account {0} exists already", AccntCode), "AccntCode", Csla.Validation.RuleSeverity.Error))
        End Sub

        Private Shared Function Load() As DataTable
            Dim t = DataStore.Load(TableName)
            For Each c In {"AccntCode", "Descriptn", "AccntType", "Currency", "Suspended"}
                If Not t.Columns.Contains(c) Then t.Columns.Add(c)
            Next
            Return t
        End Function

        Private Shared Function Find(t As DataTable, pCode As String) As DataRow
            Return t.Rows.Cast(Of DataRow)().FirstOrDefault(Function(r) String.Equals(Convert.ToString(r("AccntCode")), pCode, StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>The stored account of that code, or Nothing.</summary>
        Public Shared Function GetNA(pCode As String) As NA
            Dim r = Find(Load(), pCode)
            If r Is Nothing Then Return Nothing
            Dim a As New NA With {.AccntCode = Convert.ToString(r("AccntCode")), .Descriptn = Convert.ToString(r("Descriptn")),
                .AccntType = Convert.ToString(r("AccntType")), .Currency = Convert.ToString(r("Currency")), .Suspended = Convert.ToString(r("Suspended")) = "Y"}
            a.MarkOld()
            a._stored = a.Values()
            Return a
        End Function

        Private Sub Write(pDelete As Boolean)
            Dim t = Load()
            Dim r = Find(t, AccntCode)
            If r Is Nothing AndAlso Not pDelete Then r = t.Rows.Add()
            If pDelete Then
                If r IsNot Nothing Then t.Rows.Remove(r)
            Else
                r("AccntCode") = AccntCode : r("Descriptn") = Descriptn : r("AccntType") = AccntType : r("Currency") = Currency : r("Suspended") = If(Suspended, "Y", "N")
            End If
            DataStore.Save(t)
            _stored = Values()
        End Sub

        Protected Overrides Sub DataPortal_Insert()
            Write(False)
        End Sub
        Protected Overrides Sub DataPortal_Update()
            Write(False)
        End Sub
        Protected Overrides Sub DataPortal_DeleteSelf()
            Write(True)
        End Sub

        ''' <summary>The account of the keys typed in the form ("code"): the stored one, else a new one with that code and these values.</summary>
        Public Function CloneNA(pCombinedKey As String) As NA
            Dim found = GetNA(pCombinedKey)
            If found IsNot Nothing Then Return found
            Return New NA With {.AccntCode = pCombinedKey, .Descriptn = Descriptn, .AccntType = AccntType, .Currency = Currency, .Suspended = Suspended}
        End Function

        Public Overrides Function ToString() As String
            Return AccntCode
        End Function
    End Class

End Namespace
