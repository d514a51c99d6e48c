' Reads help topics out of a packed help file and mails a summary of the topics changed since a
' stored date. HelpReader copies the file to a temporary zip, unzips it, and turns each XML file
' in its Topics folder into a Topic; the list is cached until InvalidateCached clears it.
' BroadCastLatestUpdateOfDocument makes sure the HELPINFO mail command exists and filters the
' topics against the date read from the repository. It then runs the command with the changed
' topics as a table and the subscriber ids as recipients.
Imports System.IO
Imports velvatix.Helper
Imports System.Xml
Imports velvatix.BO
Imports System.Windows.Forms

Public Class HelpReader

    Private _fileName As String = String.Empty
    Private _zipFileName As String = String.Empty
    Private _topics As List(Of Topic) = Nothing
    Public Sub New(pFileName As String)
        _fileName = pFileName
    End Sub

    Public Function GetTopics() As List(Of Topic)

        ' The empty list is cached before any reading, so a missing file, another extension or a
        ' swallowed error leaves an empty list that later calls return until InvalidateCached.
        If _topics Is Nothing Then
            _topics = New List(Of Topic)
            Try
                If My.Computer.FileSystem.FileExists(_fileName) Then
                    If Path.GetExtension(_fileName).EndsWith("hmxz") Then
                        _zipFileName = FileRepository.GetTempFileName("zip")
                        My.Computer.FileSystem.CopyFile(_fileName, _zipFileName)
                        UIServices.WaitingPanelService.Wait("Analyse content...", Path.GetFileName(_fileName))
                        Dim _contentPath = FileCompressor.UnZipOneFile(_zipFileName)
                        Dim _ftopic As String = My.Computer.FileSystem.CombinePath(_contentPath, "Topics")
                        Dim _topicsFolder = My.Computer.FileSystem.GetDirectoryInfo(_ftopic)
                        ' Only the top folder is read, newest last write time first, so progress
                        ' and the list follow that order.
                        Dim _files = From info In _topicsFolder.GetFiles("*.xml", SearchOption.TopDirectoryOnly) Order By info.LastWriteTimeUtc Descending
                        Dim _count = _files.Count
                        Dim ix As Integer = 0
                        For Each _tpFile In _files
                            ix += 1
                            UIServices.WaitingPanelService.Wait("Read topic...", $"Topic#{ix}/{_count}: {_tpFile.Name}")
                            Dim _tp = Topic.GetTopic(_tpFile)
                            _topics.Add(_tp)
                        Next
                    End If
                End If
            Catch ex As Exception

            Finally
                ' Placed in Finally so the waiting panel is closed on every first call, even when
                ' reading throws.
                UIServices.WaitingPanelService.Done()
            End Try

        End If
        Return _topics
    End Function

    Public Sub InvalidateCached()
        _topics = Nothing
    End Sub

    Private Function ReadLastUpdate() As String
        Dim _sts As New BO.Azure.Repository(String.Empty)
        Dim _lastUpdateAsText As String = _sts.LoadFromRepository("HelpUpdateUntill", False)
        ' The stored text goes through SmartDate and ToSunDate, matching the conversion applied to
        ' topic times in the filter below.
        Return SmartDate.Parse(_lastUpdateAsText).Date.ToSunDate()
    End Function

    Public Sub BroadCastLatestUpdateOfDocument()
        Dim _cmdID As String = "HELPINFO"
        ' The command record is created only once; later broadcasts reuse it.
        If Not BO.Mail.MCD.Exists(_cmdID) Then
            Dim _mcd = BO.Mail.MCD.NewMCD(_cmdID)
            _mcd.Descriptn = "Documentation update at {P1}"
            _mcd.Template = _cmdID
            _mcd.Target = "S"
            _mcd.Save()
        End If
        Dim _cmdArgs = New Helper.velvatixCmdArgs
        '    2018-03-11T07:25:02.187Z
        Dim _updateTime = ReadLastUpdate()
        ' Only topics whose converted write time compares greater than the stored value are kept;
        ' the query runs when the table is built from it.
        Dim _updates = From topic In GetTopics() Where topic.UpdateTime.ToSunDate() > _updateTime
        _cmdArgs._bo = BO.List2Table.CreateTableFromList(_updates)
        _cmdArgs.Merge("P1", New SmartDate(_updateTime).Text)
        ' All subscriber ids go into one comma-separated recipient value.
        _cmdArgs.Merge("receipient", String.Join(",", GetSubscribers().ToArray()))
        Dim _cmd = BO.Mail.MCDInfoList.GetMCDInfo(_cmdID)
        _cmd.Run(_cmdArgs)

    End Sub

    Private Shared Function GetSubscribers() As List(Of String)
        Dim _lookups As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        ' The lookup key is matched case-insensitively.
        _lookups.Add("RegCompany", "SPC")
        Dim _allSubList As BO.Azure.Users.SubscriberInfoList = BO.Azure.Users.SubscriberInfoList.GetSubscriberInfoList(_lookups)
        Dim _allSubNames As List(Of String) = (From itm In _allSubList Select itm.SubscriberId).ToList
        Return _allSubNames
    End Function


End Class

<Serializable()>
Public Class Topic
    Public Shared Function GetTopic(pFileInfo As FileInfo) As Topic
        Dim _ret As New Topic
        ' ID and time come from the file itself, so they are set even when parsing fails and Name
        ' stays unset.
        _ret.ID = pFileInfo.Name
        _ret.UpdateTime = pFileInfo.LastWriteTimeUtc
        Try
            Dim _content = My.Computer.FileSystem.ReadAllText(pFileInfo.FullName)
            Dim _xDoc = XDocument.Parse(_content)
            ' Takes the text of the first title element with no namespace.
            _ret.Name = _xDoc.Descendants(XName.Get("title", "")).Value
        Catch ex As Exception

        End Try
        Return _ret
    End Function
    Public Property ID As String
    Public Property Name As String
    Public Property UpdateTime As Date

End Class
