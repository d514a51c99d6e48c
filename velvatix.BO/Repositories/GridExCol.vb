Imports System.Drawing

Namespace BO

    ''' <summary>
    ''' How one grid column shows: its field name, caption (or caption key), format, summary (the grid's summary type
    ''' number: Sum 0, Min 1, Max 2, Count 3, Average 4, None 6), editability, colour, order and visibility.
    ''' </summary>
    <Serializable()>
    Public Class GridExCol
        Public Name As String = String.Empty
        Public Caption As String = String.Empty
        Public CaptionKey As String = String.Empty
        Public FormatString As String = String.Empty
        ''' <summary>
        ''' Holds the summary type number, 6 (None) by default; ToXml writes it as "Agg", and
        ''' FromXml reads a missing "Agg" back as 6.
        ''' </summary>
        Public _agregate As Integer = 6
        Public Editable As Boolean
        Public Hide As Boolean
        Public NotUsed As Boolean
        Public Far As Boolean
        Public HavingIcon As Boolean
        Public Position As Integer
        ''' <summary>
        ''' Color.Empty means no background colour; ToXml then writes an empty "Color" attribute,
        ''' which FromXml skips, so the empty colour comes back as empty.
        ''' </summary>
        Public _colorBG As Color = Color.Empty

        Public Sub New()
        End Sub

        Public Sub New(pName As String, pEditable As Boolean)
            Name = pName
            Editable = pEditable
        End Sub

        Public Sub New(pName As String, pCaption As String, pEditable As Boolean)
            Name = pName
            Caption = pCaption
            Editable = pEditable
        End Sub

        Public Sub New(pName As String, pCaption As String, pFormat As String, pAggregate As Integer, pEditable As Boolean)
            Name = pName
            Caption = pCaption
            FormatString = pFormat
            _agregate = pAggregate
            Editable = pEditable
        End Sub

        ''' <summary>
        ''' Writes every field as an attribute of one "col" element; Booleans are written as their
        ''' text form, True or False, which CBool in FromXml reads back.
        ''' </summary>
        Public Function ToXml() As XElement
            Return New XElement("col", New XAttribute("Name", Name), New XAttribute("Caption", Caption), New XAttribute("CaptionKey", CaptionKey),
                New XAttribute("Format", FormatString), New XAttribute("Agg", _agregate), New XAttribute("Editable", Editable), New XAttribute("Hide", Hide),
                New XAttribute("NotUsed", NotUsed), New XAttribute("Far", Far), New XAttribute("Icon", HavingIcon), New XAttribute("Position", Position),
                New XAttribute("Color", If(_colorBG.IsEmpty, "", ColorTranslator.ToHtml(_colorBG))))
        End Function

        Public Shared Function FromXml(pCol As XElement) As GridExCol
            ' Each missing attribute falls back to the field's default: empty text, Agg 6, False,
            ' Position 0. Attribute text that CInt or CBool cannot read, such as "yes", throws
            ' instead of falling back.
            Dim _c As New GridExCol With {.Name = CStr(pCol.@Name), .Caption = If(pCol.@Caption, ""), .CaptionKey = If(pCol.@CaptionKey, ""),
                .FormatString = If(pCol.@Format, ""), ._agregate = CInt(If(pCol.@Agg, "6")), .Editable = CBool(If(pCol.@Editable, "False")),
                .Hide = CBool(If(pCol.@Hide, "False")), .NotUsed = CBool(If(pCol.@NotUsed, "False")), .Far = CBool(If(pCol.@Far, "False")),
                .HavingIcon = CBool(If(pCol.@Icon, "False")), .Position = CInt(If(pCol.@Position, "0"))}
            ' Only a non-empty colour is translated, so a column written with no colour keeps
            ' Color.Empty.
            If Not String.IsNullOrEmpty(pCol.@Color) Then _c._colorBG = ColorTranslator.FromHtml(pCol.@Color)
            Return _c
        End Function

        ''' <summary>
        ''' Pairs with ListFromXml: one "cols" element whose "col" children keep the order of
        ''' pColumns.
        ''' </summary>
        Public Shared Function ToXml(pColumns As IEnumerable(Of GridExCol)) As XElement
            Return New XElement("cols", pColumns.Select(Function(c) c.ToXml()))
        End Function

        ''' <summary>
        ''' Reads only the direct "col" children and ignores other elements; an empty "cols" gives
        ''' an empty array.
        ''' </summary>
        Public Shared Function ListFromXml(pCols As XElement) As GridExCol()
            Return pCols.Elements("col").Select(Function(x) FromXml(x)).ToArray()
        End Function
    End Class

    ''' <summary>The column sets that grids start with, by layout id: the table "GridInitialLayout" (Id, Columns XML).</summary>
    Public NotInheritable Class GridInitialLayout
        Private Sub New()
        End Sub

        ''' <summary>The initial columns of the layout id; Nothing when the store has none (the grid keeps its own).</summary>
        Public Shared Function GetGridExColById(pId As String) As GridExCol()
            Dim _t = DataStore.Load("GridInitialLayout")
            ' A store table without either column counts as having no stored layouts.
            If Not _t.Columns.Contains("Id") OrElse Not _t.Columns.Contains("Columns") Then Return Nothing
            For Each _r As DataRow In _t.Rows
                ' Ids compare ignoring case, and the first matching row wins, so a later row with
                ' the same id is never read.
                If String.Equals(Convert.ToString(_r("Id")), pId, StringComparison.OrdinalIgnoreCase) Then
                    ' The Columns text must be a "cols" element such as GridExCol.ToXml(list)
                    ' writes; XElement.Parse throws on text that is not XML.
                    Return GridExCol.ListFromXml(XElement.Parse(Convert.ToString(_r("Columns"))))
                End If
            Next
            ' Returns Nothing rather than an empty array, which tells "no stored layout" apart
            ' from a layout with no columns.
            Return Nothing
        End Function
    End Class

    ''' <summary>An imported document: its header rows and detail rows.</summary>
    <Serializable()>
    Public Class MasterDetailSet
        ''' <summary>
        ''' _master holds the header rows and _detail the detail rows; both are public and stay
        ''' Nothing until the caller sets them.
        ''' </summary>
        Public _master As DataTable
        Public _detail As DataTable
    End Class

End Namespace
