' velvatix.BO Forms: ObjectInfoReader as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.
Imports System.Reflection

Namespace BO.Forms

    ''' <summary>
    ''' The fields of a business object as form cells: each public read/write property of a simple type is a field
    ''' (a Boolean one a check box, a date one a calendar lookup, a key one shown first); each list property a grid.
    ''' </summary>
    Partial Public Class ObjectInfoReader
        Private ReadOnly _obj As Object

        Public Sub New()
        End Sub

        Public Sub New(pObj As Object)
            _obj = pObj
        End Sub

        Private Function Props() As IEnumerable(Of PropertyInfo)
            If _obj Is Nothing Then Return New PropertyInfo() {}
            Return _obj.GetType().GetProperties(BindingFlags.Public Or BindingFlags.Instance).Where(Function(p) p.CanRead AndAlso p.CanWrite AndAlso p.GetIndexParameters().Length = 0)
        End Function

        Private Shared Function IsSimple(t As Type) As Boolean
            t = If(Nullable.GetUnderlyingType(t), t)
            Return t.IsPrimitive OrElse t.IsEnum OrElse t Is GetType(String) OrElse t Is GetType(Date) OrElse t Is GetType(Decimal) OrElse t Is GetType(Csla.SmartDate)
        End Function

        ''' <summary>One cell per simple field, key fields first.</summary>
        Public ReadOnly Property GetSingleFieldInfos As List(Of CellInfo)
            Get
                Dim keys = BOFactory.GetKeys(If(_obj Is Nothing, String.Empty, _obj.GetType().FullName))
                Return Props().Where(Function(p) IsSimple(p.PropertyType)).OrderBy(Function(p) If(keys.Contains(p.Name), 0, 1)).Select(Function(p) NewCell(p)).ToList()
            End Get
        End Property

        Private Function NewCell(p As PropertyInfo) As CellInfo
            Dim t = If(Nullable.GetUnderlyingType(p.PropertyType), p.PropertyType)
            Dim c As New CellInfo With {.Name = p.Name, .MappedToField = p.Name, .CellAddress = p.Name, .Text = Convert.ToString(p.GetValue(_obj, Nothing))}
            If t Is GetType(Boolean) Then c._controlType = 1
            If t Is GetType(Date) OrElse t Is GetType(Csla.SmartDate) Then c._cellDataType = CellDataType.Date : c.LookupCode = "Date" : c.Format.Format = "yyyy-MM-dd"
            If t Is GetType(Decimal) OrElse t Is GetType(Double) OrElse t Is GetType(Single) Then c._cellDataType = CellDataType.Float
            If t Is GetType(Integer) OrElse t Is GetType(Long) OrElse t Is GetType(Short) Then c._cellDataType = CellDataType.Number
            Return c
        End Function

        ''' <summary>One grid per list field (its rows are the list's items).</summary>
        Public ReadOnly Property GetGridInfos As List(Of TableRangeInfo)
            Get
                Return Props().Where(Function(p) GetType(IList).IsAssignableFrom(p.PropertyType) AndAlso Not p.PropertyType.IsArray).Select(Function(p) New TableRangeInfo With {.Name = p.Name, ._nameRange = p.Name, ._data = p.GetValue(_obj, Nothing)}).ToList()
            End Get
        End Property
    End Class

End Namespace
