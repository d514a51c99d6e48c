' Stand-in for DevExpress.XtraLayout (members core needed on tree's LayoutControl / LayoutControlGroup).
Namespace DevExpress.XtraLayout
    Partial Public Class LayoutControl
        ''' <summary>Adds a group to the root group.</summary>
        Public Function AddGroup(group As LayoutGroup) As LayoutGroup
            Root.AddItem(group)
            Return group
        End Function
    End Class
End Namespace

Namespace DevExpress.XtraLayout
    Partial Public Class LayoutControlItem
        Public Property ControlMinSize As Size
        Public Property ImageAlignment As ContentAlignment
        Public Property ImageToTextDistance As Integer = 5
    End Class

    Partial Public Class LayoutControlGroup
        Public Sub BeginUpdate()
        End Sub
        Public Sub EndUpdate()
        End Sub
    End Class

    ''' <summary>A layout item's caption appearance is an AppearanceObject for the callers (assign, save, restore).</summary>
    Partial Public Class LayoutAppearance
        Inherits DevExpress.Utils.AppearanceObject
        Public Overloads Sub Assign(source As LayoutAppearance)
            If source Is Nothing Then Return
            Font = source.Font
            ForeColor = source.ForeColor
            BackColor = source.BackColor
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraLayout
    ''' <summary>The layout control an item belongs to is a control with a parent.</summary>
    Partial Public Interface ILayoutControl
        ReadOnly Property Parent As Control
    End Interface

    Partial Public Class LayoutControl
        Private ReadOnly Property ILayoutControl_Parent As Control Implements ILayoutControl.Parent
            Get
                Return Parent
            End Get
        End Property
    End Class
End Namespace
