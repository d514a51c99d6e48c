' Stand-in for DevExpress.XtraGrid: a GridControl shows its DataSource's rows in a DataGridView; its GridView
' keeps the view options and refreshes the rows on LayoutChanged.
Imports System.ComponentModel
Imports System.Windows.Forms

Namespace DevExpress.XtraGrid

    Public Class ViewCollection
        Inherits List(Of Views.Base.BaseView)
        Public Overloads Sub AddRange(views As Views.Base.BaseView())
            MyBase.AddRange(views)
        End Sub
    End Class

    Public Class GridControl
        Inherits Control
        Implements ISupportInitialize

        Friend ReadOnly Table As New DataGridView With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False,
            .AllowUserToDeleteRows = False, .ReadOnly = True, .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells,
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect}
        Private _dataSource As Object

        Public Sub New()
            Controls.Add(Table)
        End Sub

        Public Property MainView As Views.Base.BaseView
        Public Property MenuManager As Object
        Public ReadOnly Property ViewCollection As New ViewCollection

        Public Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(value As Object)
                _dataSource = value
                Table.DataSource = value
            End Set
        End Property

        ''' <summary>Shows the current rows of the data source again.</summary>
        Public Sub RefreshDataSource()
            Table.DataSource = Nothing
            Table.DataSource = _dataSource
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Views.Base

    Public Class BaseView
        Inherits Component
        Implements ISupportInitialize

        Public Property Name As String
        Public Property GridControl As GridControl
        Public Property BorderStyle As XtraEditors.Controls.BorderStyles

        ''' <summary>Redraws the view over the current rows of its grid.</summary>
        Public Sub LayoutChanged()
            GridControl?.RefreshDataSource()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Views.Grid

    Public Class GridOptionsBehavior
        Public Property Editable As Boolean = True
        Public Property [ReadOnly] As Boolean
    End Class

    Public Class GridView
        Inherits Base.BaseView
        Public ReadOnly Property OptionsBehavior As New GridOptionsBehavior
    End Class

End Namespace
