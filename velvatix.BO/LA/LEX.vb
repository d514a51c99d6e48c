' velvatix.BO LA: LEX, the import settings: what becomes of an import file once its documents are posted.

Namespace BO.LA

    ''' <summary>Read from the data-store table SETTING: LEX.AttachedToJournal and LEX.RenameFile (Y/N); neither moves the file to the backup folder.</summary>
    Partial Public Class LEX

        Public Property AttachedToJournal As Boolean
        Public Property RenameFile As Boolean

        Public Shared ReadOnly Property GetLEX As LEX
            Get
                Dim _t = DataStore.Load("SETTING")
                Dim _on = Function(k As String) _t.Columns.Contains("Code") AndAlso _t.Rows.Cast(Of DataRow)().Any(Function(r) String.Equals(Convert.ToString(r("Code")), k, StringComparison.OrdinalIgnoreCase) AndAlso Convert.ToString(r("Value")).ToUpper().StartsWith("Y"))
                Return New LEX With {.AttachedToJournal = _on("LEX.AttachedToJournal"), .RenameFile = _on("LEX.RenameFile")}
            End Get
        End Property
    End Class

End Namespace
