' velvatix.BO core: PFAInfo as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO

    ''' <summary>
    ''' An action of a template form (table "PFA"): its code and caption, the URL command it runs (MyCommand) with
    ''' arguments decorated with the form's values (MyArgs), and the question asked before (Confirmation).
    ''' </summary>
    Partial Public Class PFAInfo

        Public Sub New()
        End Sub

        Public Property ActionCode As String = String.Empty

        Public ReadOnly Property Code As String
            Get
                Return ActionCode
            End Get
        End Property

        Public Property Descriptn As String = String.Empty

        Public Property Confirmation As String = String.Empty

        ''' <summary>
        ''' Marks the form data the action ran on: its Status becomes the action code and it is locked (its formulas are
        ''' burnt to values when it is opened again). False when there is no such form data.
        ''' </summary>
        Public Function MarkingPFD(pDataFormId As Integer) As Boolean
            Dim _pfd = PFD.GetPFD(pDataFormId)
            If _pfd Is Nothing Then Return False
            _pfd.Status = ActionCode
            _pfd.IsLocked = True
            _pfd.Save()
            Return True
        End Function

        Public Property MyArgs As String = String.Empty

        Public Property MyCommand As String = String.Empty

        Public ReadOnly Property NeedConfirmation As Boolean
            Get
                Return Not String.IsNullOrWhiteSpace(Confirmation)
            End Get
        End Property

        Public Property PbfCode As String = String.Empty
    End Class

End Namespace
