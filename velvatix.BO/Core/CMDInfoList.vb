Namespace BO

    ''' <summary>
    ''' The user-defined commands (table "CMD"): each row a CMDInfo with its id, the object type it applies to (ObjType,
    ''' a class schema name), its group (sub-commands name their main command in CmdGroup) and its sequence.
    ''' </summary>
    Public Class CMDInfoList
        Inherits RecordList(Of CMDInfo)

        Public Property ObjType As String = String.Empty

        Protected Overrides ReadOnly Property TableName As String
            Get
                Return "CMD"
            End Get
        End Property

        Private Shared Function All() As CMDInfoList
            Dim l As New CMDInfoList
            l.Load()
            Return l
        End Function

        Private Shared Function Select_(pWhere As Func(Of CMDInfo, Boolean)) As CMDInfoList
            Dim r As New CMDInfoList
            For Each c In All().Where(pWhere).OrderBy(Function(x) Convert.ToString(x.CmdSequence))
                r.Add(c)
            Next
            Return r
        End Function

        ''' <summary>The commands that apply to objects of the type (its class schema name), in sequence order.</summary>
        Public Shared Function GetCMDInfoListByObjType(pObjType As String) As CMDInfoList
            Dim r = Select_(Function(c) String.Equals(Convert.ToString(c.CmdContext), pObjType, StringComparison.OrdinalIgnoreCase))
            r.ObjType = pObjType
            Return r
        End Function

        ''' <summary>The commands whose group is the given command, in sequence order.</summary>
        Public Shared Function GetSubCMDInfos(pCmdId As Object) As List(Of CMDInfo)
            Return Select_(Function(c) Convert.ToString(c.CmdGroup) = Convert.ToString(pCmdId) AndAlso Convert.ToString(c.CmdId) <> Convert.ToString(pCmdId)).ToList()
        End Function

        Public Shared Function GetCMDInfoByID(pCmdId As Object) As CMDInfo
            Return All().FirstOrDefault(Function(c) Convert.ToString(c.CmdId) = Convert.ToString(pCmdId))
        End Function

        ''' <summary>True when a command has the id; pInfo then holds it.</summary>
        Public Shared Function ContainsCode(pCmdId As Object, ByRef pInfo As CMDInfo) As Boolean
            pInfo = GetCMDInfoByID(pCmdId)
            Return pInfo IsNot Nothing
        End Function
    End Class

End Namespace
