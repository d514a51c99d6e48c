' Adapts a pivot gadget to the dashboard layout by giving it an icon and a display name and
' exposing the hosted pivot grid's view options as plain Boolean properties. Each property reads
' and writes the grid's OptionsView directly through GetGadget, so no value is held in this item
' and every change takes effect on the live grid at once.
Imports DevExpress.XtraPivotGrid

Namespace Dashboard
Public Class PivotGadgetLayoutItem
    Inherits GadgetLayoutItem
    ''' <summary>
    ''' Returns Nothing when the hosted control is not a PivotGadget, and every property below would
    ''' then fail on the null gadget.
    ''' </summary>
    Friend Function GetGadget() As PivotGadget
        Return TryCast(Me.controlCore, PivotGadget)
    End Function
    ''' <summary>
    ''' The icon and name come from the resource lookups, so they follow whatever those resources
    ''' return.
    ''' </summary>
    Protected Overrides Function GetGadgetIcon() As Image
        Return BO.ResourceProxy.GetImg("imgTotal", Nothing)
    End Function
    Protected Overrides Function GetGadgetName() As String
        Return Helper.SatResourceProxy.ResStr("Pivot Gadget")
    End Function
    ''' <summary>
    ''' PivotGadget's RestoreSettingFromXML sets this to False on every restore, overriding a value
    ''' set here earlier.
    ''' </summary>
    Public Property ShowFilterHeaders() As Boolean
        Get
            Return GetGadget()._pivot.OptionsView.ShowFilterHeaders
        End Get
        Set(ByVal value As Boolean)
            GetGadget()._pivot.OptionsView.ShowFilterHeaders = value
        End Set
    End Property

    ''' <summary>
    ''' Controls the bar that separates the filter header area from the rest of the grid.
    ''' </summary>
    Public Property ShowFilterSeparatorBar() As Boolean
        Get
            Return GetGadget()._pivot.OptionsView.ShowFilterSeparatorBar
        End Get
        Set(ByVal value As Boolean)
            GetGadget()._pivot.OptionsView.ShowFilterSeparatorBar = value
        End Set
    End Property

    ''' <summary>
    ''' Like ShowFilterHeaders, this is forced to False whenever the gadget restores its settings.
    ''' </summary>
    Public Property ShowDataHeaders() As Boolean
        Get
            Return GetGadget()._pivot.OptionsView.ShowDataHeaders
        End Get
        Set(ByVal value As Boolean)
            GetGadget()._pivot.OptionsView.ShowDataHeaders = value
        End Set
    End Property

    Public Property ShowColumnHeaders() As Boolean
        Get
            Return GetGadget()._pivot.OptionsView.ShowColumnHeaders
        End Get
        Set(ByVal value As Boolean)
            GetGadget()._pivot.OptionsView.ShowColumnHeaders = value
        End Set
    End Property

    Public Property ShowRowHeaders() As Boolean
        Get
            Return GetGadget()._pivot.OptionsView.ShowRowHeaders
        End Get
        Set(ByVal value As Boolean)
            GetGadget()._pivot.OptionsView.ShowRowHeaders = value
        End Set
    End Property

    ''' <summary>
    ''' Row totals are per-group subtotals; grand totals and their header are separate options
    ''' below.
    ''' </summary>
    Public Property ShowRowTotals() As Boolean
        Get
            Return GetGadget()._pivot.OptionsView.ShowRowTotals
        End Get
        Set(ByVal value As Boolean)
            GetGadget()._pivot.OptionsView.ShowRowTotals = value
        End Set
    End Property

    Public Property ShowRowGrandTotals() As Boolean
        Get
            Return GetGadget()._pivot.OptionsView.ShowRowGrandTotals
        End Get
        Set(ByVal value As Boolean)
            GetGadget()._pivot.OptionsView.ShowRowGrandTotals = value
        End Set
    End Property

    ''' <summary>
    ''' Applies only where row grand totals are shown.
    ''' </summary>
    Public Property ShowRowGrandTotalHeader() As Boolean
        Get
            Return GetGadget()._pivot.OptionsView.ShowRowGrandTotalHeader
        End Get
        Set(ByVal value As Boolean)
            GetGadget()._pivot.OptionsView.ShowRowGrandTotalHeader = value
        End Set
    End Property

    ''' <summary>
    ''' The column options mirror the row options one for one.
    ''' </summary>
    Public Property ShowColumnTotals() As Boolean
        Get
            Return GetGadget()._pivot.OptionsView.ShowColumnTotals
        End Get
        Set(ByVal value As Boolean)
            GetGadget()._pivot.OptionsView.ShowColumnTotals = value
        End Set
    End Property

    Public Property ShowColumnGrandTotals() As Boolean
        Get
            Return GetGadget()._pivot.OptionsView.ShowColumnGrandTotals
        End Get
        Set(ByVal value As Boolean)
            GetGadget()._pivot.OptionsView.ShowColumnGrandTotals = value
        End Set
    End Property

    Public Property ShowColumnGrandTotalHeader() As Boolean
        Get
            Return GetGadget()._pivot.OptionsView.ShowColumnGrandTotalHeader
        End Get
        Set(ByVal value As Boolean)
            GetGadget()._pivot.OptionsView.ShowColumnGrandTotalHeader = value
        End Set
    End Property

    ''' <summary>
    ''' Horizontal and vertical grid lines are set independently.
    ''' </summary>
    Public Property ShowHorzLines() As Boolean
        Get
            Return GetGadget()._pivot.OptionsView.ShowHorzLines
        End Get
        Set(ByVal value As Boolean)
            GetGadget()._pivot.OptionsView.ShowHorzLines = value
        End Set
    End Property

    Public Property ShowVertLines() As Boolean
        Get
            Return GetGadget()._pivot.OptionsView.ShowVertLines
        End Get
        Set(ByVal value As Boolean)
            GetGadget()._pivot.OptionsView.ShowVertLines = value
        End Set
    End Property
End Class
End Namespace
