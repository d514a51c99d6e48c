' velvatix.BO DM: DMD, the document management settings.

Namespace BO.DM

    ''' <summary>The document management settings, read from the data-store table SETTING: DMD.Overwrite (Y: a file submitted
    ''' again replaces the stored document of the same name) and DMD.ClearSource (Y: the submitted file is removed).</summary>
    Partial Public Class DMD

        Public Sub New()
        End Sub

        Public Property Overwrite As Boolean
        Public Property ClearSource As Boolean

        Public Shared ReadOnly Property GetDMDInfo As DMD
            Get
                Dim t = DataStore.Load("SETTING")
                Dim yes = Function(k As String) t.Columns.Contains("Code") AndAlso t.Rows.Cast(Of DataRow)().Any(Function(r) String.Equals(Convert.ToString(r("Code")), k, StringComparison.OrdinalIgnoreCase) AndAlso Convert.ToString(r("Value")).Trim().ToUpper().StartsWith("Y"))
                Return New DMD With {.Overwrite = yes("DMD.Overwrite"), .ClearSource = yes("DMD.ClearSource")}
            End Get
        End Property
    End Class

End Namespace
