Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports velvatix.BO.Forms

Namespace Forms

    ''' <summary>Grid editor for a radio cell: the items of the cell's validation list. It keeps the cell info it was made for.</summary>
    Public Class riRadio
        Inherits RepositoryItemRadioGroup
        Friend _cellInfo As CellInfo

        Public Sub New()
        End Sub

        Public Sub New(info As CellInfo)
            _cellInfo = info
            If info IsNot Nothing AndAlso TypeOf info.ValidationList Is IEnumerable Then
                For Each it In CType(info.ValidationList, IEnumerable)
                    Items.Add(New DevExpress.XtraEditors.Controls.RadioGroupItem(it, Convert.ToString(it)))
                Next
            End If
        End Sub

        Public Overrides Sub Assign(item As RepositoryItem)
            MyBase.Assign(item)
            Dim source = TryCast(item, riRadio)
            If source IsNot Nothing Then _cellInfo = source._cellInfo
        End Sub

        ''' <summary>The column's radio items as XML (for the grid's custom-editor layout).</summary>
        Public Function SaveSettings(fieldName As String) As XElement
            Return New XElement("riRadio", New XAttribute("Column", fieldName), New XAttribute("Columns", Columns),
                Items.Select(Function(i) New XElement("Item", New XAttribute("Value", Convert.ToString(i.Value)), New XAttribute("Description", If(i.Description, "")))))
        End Function

        Public Sub RestoreSettings(xele As XElement)
            Dim x = If(xele.Name.LocalName = "riRadio", xele, xele.Descendants("riRadio").FirstOrDefault())
            If x Is Nothing Then Return
            Columns = CInt(If(x.@Columns, "0"))
            Items.Clear()
            For Each i In x.Elements("Item")
                Items.Add(New DevExpress.XtraEditors.Controls.RadioGroupItem(CStr(i.@Value), CStr(i.@Description)))
            Next
        End Sub
    End Class

    ''' <summary>Grid editor for a progress cell (0-100). It keeps the cell info it was made for.</summary>
    Public Class riProgress
        Inherits RepositoryItemProgressBar
        Friend _cellInfo As CellInfo

        Public Sub New()
        End Sub

        Public Sub New(info As CellInfo)
            _cellInfo = info
        End Sub

        Public Overrides Sub Assign(item As RepositoryItem)
            MyBase.Assign(item)
            Dim source = TryCast(item, riProgress)
            If source IsNot Nothing Then _cellInfo = source._cellInfo
        End Sub
    End Class

    ''' <summary>Grid editor for a picture cell. It keeps the cell info it was made for.</summary>
    Public Class riPicture
        Inherits RepositoryItemPictureEdit
        Friend _cellInfo As CellInfo

        Public Sub New()
        End Sub

        Public Sub New(info As CellInfo)
            _cellInfo = info
        End Sub

        Public Overrides Sub Assign(item As RepositoryItem)
            MyBase.Assign(item)
            Dim source = TryCast(item, riPicture)
            If source IsNot Nothing Then _cellInfo = source._cellInfo
        End Sub
    End Class

    ''' <summary>Grid editor for a link cell. It keeps the cell info it was made for.</summary>
    Public Class riLink
        Inherits RepositoryItemHyperLinkEdit
        Friend _cellInfo As CellInfo

        Public Sub New()
        End Sub

        Public Sub New(info As CellInfo)
            _cellInfo = info
        End Sub

        Public Overrides Sub Assign(item As RepositoryItem)
            MyBase.Assign(item)
            Dim source = TryCast(item, riLink)
            If source IsNot Nothing Then _cellInfo = source._cellInfo
        End Sub
    End Class

    ''' <summary>Grid editor for a wrapped-text cell. It keeps the cell info it was made for.</summary>
    Public Class riMemoBox
        Inherits RepositoryItemMemoEdit
        Friend _cellInfo As CellInfo

        Public Sub New()
        End Sub

        Public Sub New(info As CellInfo)
            _cellInfo = info
        End Sub

        Public Overrides Sub Assign(item As RepositoryItem)
            MyBase.Assign(item)
            Dim source = TryCast(item, riMemoBox)
            If source IsNot Nothing Then _cellInfo = source._cellInfo
        End Sub
    End Class

    ''' <summary>Grid editor for a month cell (yyyy-MM). It keeps the cell info it was made for.</summary>
    Public Class riMonthEdit
        Inherits RepositoryItemDateEdit
        Friend _cellInfo As CellInfo

        Public Sub New()
        End Sub

        Public Sub New(info As CellInfo)
            _cellInfo = info
            DisplayFormat.FormatType = DevExpress.Utils.FormatType.DateTime
            DisplayFormat.FormatString = "yyyy-MM"
        End Sub

        Public Overrides Sub Assign(item As RepositoryItem)
            MyBase.Assign(item)
            Dim source = TryCast(item, riMonthEdit)
            If source IsNot Nothing Then _cellInfo = source._cellInfo
        End Sub
    End Class

    ''' <summary>Grid editor for a plain text cell. It keeps the cell info it was made for.</summary>
    Public Class riTextEdit
        Inherits RepositoryItemTextEdit
        Friend _cellInfo As CellInfo

        Public Sub New()
        End Sub

        Public Sub New(info As CellInfo)
            _cellInfo = info
        End Sub

        Public Overrides Sub Assign(item As RepositoryItem)
            MyBase.Assign(item)
            Dim source = TryCast(item, riTextEdit)
            If source IsNot Nothing Then _cellInfo = source._cellInfo
        End Sub
    End Class

    ''' <summary>
    ''' Grid editor for a combo cell: a search lookup over the cell's list, registered under the name "riCombo" so grids
    ''' create a velvatixCombo for it; keeps its popup size and layout.
    ''' </summary>
    Public Class riCombo
        Inherits RepositoryItemSearchLookUpEdit
        Implements IGridPopupControl

        Friend Const EditorName As String = "riCombo"
        Friend _cellInfo As CellInfo

        Public Sub New()
        End Sub

        Public Sub New(info As CellInfo)
            _cellInfo = info
        End Sub

        Public Shared Sub Register()
            If DevExpress.XtraEditors.Registrator.EditorRegistrationInfo.Default.Editors.Contains(EditorName) Then Return
            DevExpress.XtraEditors.Registrator.EditorRegistrationInfo.Default.Editors.Add(New DevExpress.XtraEditors.Registrator.EditorClassInfo(EditorName, GetType(velvatixCombo), GetType(riCombo), GetType(DevExpress.XtraEditors.ViewInfo.ButtonEditViewInfo), New DevExpress.XtraEditors.Drawing.ButtonEditPainter(), True))
        End Sub

        Public Overrides ReadOnly Property EditorTypeName As String
            Get
                Return EditorName
            End Get
        End Property

        Public Property Width As Integer Implements IGridPopupControl.Width
        Public Property Height As Integer Implements IGridPopupControl.Height
        Public Property Layout As String Implements IGridPopupControl.Layout

        Public Overrides Sub Assign(item As RepositoryItem)
            MyBase.Assign(item)
            Dim source = TryCast(item, riCombo)
            If source Is Nothing Then Return
            _cellInfo = source._cellInfo
            Width = source.Width
            Height = source.Height
            Layout = source.Layout
        End Sub

        Public Overrides Function CreateEditor() As BaseEdit
            Dim e As New velvatixCombo
            e.Properties.Assign(Me)
            Return e
        End Function
    End Class

End Namespace
