Namespace BO.Mail

    Partial Public Class MCDInfo
        ''' <summary>Runs the mail command with the command's arguments as a dictionary and its rows as a table
        ''' (UCBase's "mail" URL command); returns what was sent, for the result alert.</summary>
        Public Function Run(pArgs As Dictionary(Of String, String), pTable As DataTable) As String
            Dim _args As New velvatixCmdArgs(McdCode)
            If pArgs IsNot Nothing Then
                For Each _kv In pArgs
                    _args.Merge(_kv.Key, _kv.Value)
                Next
            End If
            _args._bo = pTable
            Run(_args)
            Return String.Format("{0} -> {1}", Descriptn, _args.GetValueByKey("receipient", String.Empty))
        End Function
    End Class

End Namespace
