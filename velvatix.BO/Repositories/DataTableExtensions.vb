Imports System.Runtime.CompilerServices

Namespace BO

    Public Module DataTableExtensions
        ''' <summary>The table's columns: name (ignoring case) to ordinal.</summary>
        <Extension()>
        Public Function MyColumns(pTable As DataTable) As Dictionary(Of String, Integer)
            Dim _dic As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
            If pTable Is Nothing Then Return _dic
            For Each _c As DataColumn In pTable.Columns
                _dic(_c.ColumnName) = _c.Ordinal
            Next
            Return _dic
        End Function

        ''' <summary>The columns by caption (ignoring case) to ordinal; a column without caption goes by its name.</summary>
        <Extension()>
        Public Function MyColumnHeaders(pTable As DataTable) As Dictionary(Of String, Integer)
            Dim _dic As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
            If pTable Is Nothing Then Return _dic
            For Each _c As DataColumn In pTable.Columns
                Dim _h = If(String.IsNullOrEmpty(_c.Caption), _c.ColumnName, _c.Caption)
                If Not _dic.ContainsKey(_h) Then _dic(_h) = _c.Ordinal
            Next
            Return _dic
        End Function

        ''' <summary>A parser per column ordinal, turning cell text into the column's type.</summary>
        <Extension()>
        Public Function MyParser(pTable As DataTable) As Dictionary(Of Integer, velvatixParse)
            Dim _dic As New Dictionary(Of Integer, velvatixParse)
            If pTable Is Nothing Then Return _dic
            For Each _c As DataColumn In pTable.Columns
                _dic(_c.Ordinal) = New velvatixParse(_c.DataType)
            Next
            Return _dic
        End Function
    End Module

    ''' <summary>Turns text read from a sheet into a value of the target type (DBNull for empty or unreadable text).</summary>
    Public Class velvatixParse
        Private ReadOnly _type As Type

        Public Sub New(pType As Type)
            _type = If(pType, GetType(String))
        End Sub

        Public Function Parse(pRaw As String) As Object
            If _type Is GetType(String) Then Return If(pRaw, String.Empty)
            If String.IsNullOrWhiteSpace(pRaw) Then Return DBNull.Value
            Try
                If _type Is GetType(Date) Then Return Date.Parse(pRaw, Globalization.CultureInfo.InvariantCulture)
                If _type Is GetType(Boolean) Then Return pRaw.Trim().ToUpperInvariant() = "Y" OrElse pRaw.Trim().ToUpperInvariant() = "TRUE" OrElse pRaw.Trim() = "1"
                Return Convert.ChangeType(pRaw, _type, Globalization.CultureInfo.InvariantCulture)
            Catch ex As FormatException
                Return DBNull.Value
            End Try
        End Function
    End Class

End Namespace
