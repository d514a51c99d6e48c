' velvatix.BO Apps: ADAT, an application-data entry to create, change, pin or delete (table "ADAT").

Namespace BO.Apps

    ''' <summary>An entry of data-store table "ADAT" (see ADATInfo): pinned parts and tiles of the home screen.</summary>
    Partial Public Class ADAT

        Friend Const TableName As String = "ADAT"

        Public Sub New()
        End Sub

        Public Property LineNo As Integer
        Public Property DataType As String = String.Empty
        Public Property VersionNo As String = String.Empty
        Public Property Command As String = String.Empty
        Public Property DAG As String = String.Empty
        Public Property Data As String = String.Empty

        Friend Shared Function LoadTable() As DataTable
            Dim _t As DataTable = DataStore.Load(TableName)
            If Not _t.Columns.Contains("LineNo") Then _t.Columns.Add("LineNo", GetType(Integer))
            For Each _c In {"DataType", "VersionNo", "Command", "DAG", "Data"}
                If Not _t.Columns.Contains(_c) Then _t.Columns.Add(_c)
            Next
            Return _t
        End Function

        ''' <summary>"BE_User" of the current user, the VersionNo of an entry that is the user's own.</summary>
        Private Shared Function MyVersionNo() As String
            Return String.Format("{0}_{1}", Helper.Context.velvatixContext.CurrentBECode, Helper.Context.velvatixContext.CurrentUserCode)
        End Function

        ''' <summary>Writes the entry (a new one gets the next line number) and drops the cached list.</summary>
        Public Sub Save()
            Dim _t As DataTable = LoadTable()
            Dim _row As DataRow = _t.AsEnumerable().FirstOrDefault(Function(r) CInt(r("LineNo")) = LineNo AndAlso LineNo > 0)
            If _row Is Nothing Then
                LineNo = If(_t.Rows.Count = 0, 1, _t.AsEnumerable().Max(Function(r) CInt(r("LineNo"))) + 1)
                _row = _t.Rows.Add()
                _row("LineNo") = LineNo
            End If
            _row("DataType") = DataType : _row("VersionNo") = VersionNo : _row("Command") = Command
            _row("DAG") = DAG : _row("Data") = Data
            DataStore.Save(_t)
            ADATInfoList.InvalidateCache()
        End Sub

        ''' <summary>A new entry for a tile layout (as TileElementDialog saves it) in a data access group.</summary>
        Public Shared Function CreateAndSaveADAT(pTileXml As XElement, pDAG As String) As ADAT
            Dim _cmd As XElement = pTileXml?.Descendants("Command").FirstOrDefault
            Dim _adat As New ADAT With {.DataType = "PIN_TILE", .VersionNo = MyVersionNo(), .DAG = If(pDAG, String.Empty),
                .Command = If(_cmd Is Nothing, String.Empty, _cmd.Value), .Data = If(pTileXml Is Nothing, String.Empty, pTileXml.ToString)}
            _adat.Save()
            Return _adat
        End Function

        ''' <summary>The stored entry with that line number, or Nothing.</summary>
        Public Shared Function GetADAT(pLineNo As Integer) As ADAT
            Dim _row As DataRow = LoadTable().AsEnumerable().FirstOrDefault(Function(r) CInt(r("LineNo")) = pLineNo)
            If _row Is Nothing Then Return Nothing
            Return New ADAT With {.LineNo = pLineNo, .DataType = Convert.ToString(_row("DataType")), .VersionNo = Convert.ToString(_row("VersionNo")),
                .Command = Convert.ToString(_row("Command")), .DAG = Convert.ToString(_row("DAG")), .Data = Convert.ToString(_row("Data"))}
        End Function

        Public Shared Sub DeleteADAT(pLineNo As Integer)
            Dim _t As DataTable = LoadTable()
            For Each _row In _t.AsEnumerable().Where(Function(r) CInt(r("LineNo")) = pLineNo).ToList()
                _t.Rows.Remove(_row)
            Next
            DataStore.Save(_t)
            ADATInfoList.InvalidateCache()
        End Sub

        ''' <summary>Pins a part's command as a home tile ("PIN_" and its shortcut): for everyone, or for the current
        ''' user only; in a data access group (empty: every group).</summary>
        Public Shared Function PinShortCmd(pArgs As Helper.velvatixCmdArgs, pForEveryone As Boolean, pDAG As String) As ADAT
            Dim _adat As New ADAT With {.DataType = "PIN_" & pArgs.ShortCut}
            _adat.UpdatePinShortCmd(pArgs, String.Empty, pForEveryone, pDAG)
            Return _adat
        End Function

        ''' <summary>Sets the entry's command, tile group, owner (everyone or the current user) and data access group,
        ''' and saves it. A new entry's tile shows the command's caption (else its shortcut).</summary>
        Public Sub UpdatePinShortCmd(pArgs As Helper.velvatixCmdArgs, pGroup As String, pForEveryone As Boolean, pDAG As String)
            Command = pArgs.ToUrlCommandString(True)
            VersionNo = If(pForEveryone, String.Empty, MyVersionNo())
            DAG = If(pDAG, String.Empty)
            Dim _x As XElement = If(String.IsNullOrEmpty(Data), New XElement("tile", New XAttribute("TextB1", If(String.IsNullOrEmpty(pArgs.Caption), pArgs.ShortCut, pArgs.Caption))), XElement.Parse(Data))
            If Not String.IsNullOrEmpty(pGroup) Then _x.SetAttributeValue("TileGroup", pGroup)
            Data = _x.ToString
            Save()
        End Sub
    End Class

End Namespace
