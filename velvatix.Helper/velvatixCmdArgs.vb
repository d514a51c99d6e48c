Imports System.Text.RegularExpressions

''' <summary>A command for a part or a service: its shortcut, its id, an attached object and named arguments.</summary>
''' <remarks>
''' A command comes from a link such as "lanletec://JQ?id=12&amp;refresh=Y" (or phoebus://): the host part is the
''' shortcut and the query holds the arguments (_urlArgs); _RelatedData adds or overrides arguments.
''' Reserved arguments: "show" (N/0: run without showing a part), "refresh" (Y/1/True: refresh the caller
''' afterwards), "confirmation"/"confirm" (ask before running), "ack" (message after running), "window",
''' "dialog", "action", "be" (business entity).
''' An alert is a command with an alert text (_AlertText): a text alert (shortcut TextAlert), a file alert
''' (FileAlert, _ID is the file), a data alert (DataAlert, BO is the data), an error alert (ErrorAlert, BO is the
''' exception), or a link (any other shortcut: the command to run when the user opens the alert).
''' </remarks>
<Serializable()>
Public Class velvatixCmdArgs
    Public Const TextAlertCmd As String = "TextAlert"
    Public Const FileAlertCmd As String = "FileAlert"
    Public Const DataAlertCmd As String = "DataAlert"
    Public Const ErrorAlertCmd As String = "ErrorAlert"
    ''' <summary>The scheme of the links this class writes; phoebus:// links are read as well.</summary>
    Public Const UrlScheme As String = "lanletec://"

    Public _shortCut As String = String.Empty
    Public _ID As String = String.Empty
    Public _bo As Object
    ''' <summary>Where the part opens (a value of the "window" argument, e.g. "Dialog").</summary>
    Public _window As String = String.Empty
    ''' <summary>Arguments added to (and overriding) those of the link.</summary>
    Public _RelatedData As Dictionary(Of String, String)
    ''' <summary>The command definition (a BO.CMDInfo) this command comes from, if any.</summary>
    <NonSerialized()>
    Public _cmdInfo As Object
    ''' <summary>The transaction the part runs (Create, ...); read as the "action" argument.</summary>
    Public _Action As String = String.Empty
    ''' <summary>An alert's text as written, before translation and formatting.</summary>
    Public _OriginalText As String = String.Empty
    ''' <summary>The text an alert shows.</summary>
    Public _AlertText As String = String.Empty
    ''' <summary>The query part of the link: "k1=v1&amp;k2=v2".</summary>
    Public _urlArgs As String = String.Empty
    ''' <summary>The business entity the command runs for; read as the "be" argument.</summary>
    Public _entity As String = String.Empty
    ''' <summary>The value a part hands back to the caller when it closes (see GetOutputVariable).</summary>
    Public _output As Object
    Private _caption As String = String.Empty

    Public Sub New()
    End Sub

    ''' <summary>A shortcut, or a whole link ("lanletec://SC?k=v", "SC?k=v") that is split into shortcut and arguments.</summary>
    Public Sub New(pShortCut As String)
        If pShortCut IsNot Nothing AndAlso (pShortCut.Contains("://") OrElse pShortCut.Contains("?")) Then
            ParseLink(pShortCut)
        Else
            _shortCut = pShortCut
        End If
    End Sub

    ''' <summary>A text argument is the default parameter (the id); any other object is attached as the BO.</summary>
    Public Sub New(pShortCut As String, pArg As Object)
        _shortCut = pShortCut
        If TypeOf pArg Is String Then _ID = CStr(pArg) Else _bo = pArg
    End Sub

    ''' <summary>A command with its arguments as a query string ("k1=v1&amp;k2=v2"), the window to open it in and an attached object.</summary>
    Public Sub New(pCmd As String, pArg As String, pWindow As String, pObj As Object)
        Me.New(pCmd)
        If Not String.IsNullOrEmpty(pArg) Then
            _urlArgs = If(String.IsNullOrEmpty(_urlArgs), pArg, _urlArgs & "&" & pArg)
        End If
        _window = If(pWindow, String.Empty)
        _bo = pObj
    End Sub

    Private Sub ParseLink(pLink As String)
        Dim _link = pLink.Trim()
        Dim _schemeAt = _link.IndexOf("://", StringComparison.Ordinal)
        If _schemeAt >= 0 Then _link = _link.Substring(_schemeAt + 3)
        Dim _queryAt = _link.IndexOf("?"c)
        If _queryAt >= 0 Then
            _shortCut = _link.Substring(0, _queryAt).TrimEnd("/"c)
            _urlArgs = _link.Substring(_queryAt + 1)
        Else
            _shortCut = _link.TrimEnd("/"c)
        End If
    End Sub

#Region " Properties "
    Public Property ShortCut As String
        Get
            Return _shortCut
        End Get
        Set(value As String)
            _shortCut = value
        End Set
    End Property

    ''' <summary>The id the command opens: the one given, else the first argument.</summary>
    Public Property ID As String
        Get
            Return GetDefaultParameter()
        End Get
        Set(value As String)
            _ID = value
        End Set
    End Property

    Public Property BO As Object
        Get
            Return _bo
        End Get
        Set(value As Object)
            _bo = value
        End Set
    End Property

    ''' <summary>The title of the part or alert; by default the translated shortcut.</summary>
    Public Property Caption As String
        Get
            If Not String.IsNullOrEmpty(_caption) Then Return _caption
            Return SatResourceProxy.ResStr(_shortCut)
        End Get
        Set(value As String)
            _caption = value
        End Set
    End Property

    ''' <summary>True when the shortcut names a part (a UCBase) rather than an application command.</summary>
    Public Property IsUCPart As Boolean

    ''' <summary>The commands of the parts shown together by a multi-part command.</summary>
    Public ReadOnly Property MySubCmdArgs As New List(Of velvatixCmdArgs)

    ''' <summary>False when the "show" argument is N, 0, No or False: the command then runs without its part.</summary>
    Public ReadOnly Property ShowUI As Boolean
        Get
            Return Not GetValueByKey("show", String.Empty).Trim().MatchesRegExp("^(N|0|No|False)$", True)
        End Get
    End Property

    ''' <summary>True when the "refresh" argument is Y, 1 or True, or the command definition asks to refresh after running.</summary>
    Public ReadOnly Property TriggerRefresh As Boolean
        Get
            Dim _refresh = GetValueByKey("refresh", String.Empty).Trim()
            If Not String.IsNullOrEmpty(_refresh) Then Return _refresh.MatchesRegExp("^(Y|1|Yes|True)$", True)
            If _cmdInfo IsNot Nothing Then
                Try
                    Return CBool(_cmdInfo.RefreshAfterRunning)
                Catch ex As Exception
                    Return False
                End Try
            End If
            Return False
        End Get
    End Property

    ''' <summary>True when this command is an alert to show to the user.</summary>
    Public ReadOnly Property IsAlert As Boolean
        Get
            Return Not String.IsNullOrEmpty(_AlertText)
        End Get
    End Property
#End Region

#Region " Arguments "
    ''' <summary>Sets the argument pKey to pValue, adding it or replacing its value.</summary>
    Public Sub Merge(pKey As String, pValue As String)
        If _RelatedData Is Nothing Then _RelatedData = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        _RelatedData(pKey) = pValue
    End Sub

    ''' <summary>All arguments (a new dictionary, keys compared ignoring case): those of the link, then _RelatedData, action, window and be.</summary>
    Public Function GetDictionary() As Dictionary(Of String, String)
        Dim _dic As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        If Not String.IsNullOrEmpty(_urlArgs) Then
            For Each _pair In _urlArgs.SplitToParaDic(False)
                _dic(_pair.Key) = _pair.Value
            Next
        End If
        If _RelatedData IsNot Nothing Then
            For Each _pair In _RelatedData
                If _pair.Key IsNot Nothing Then _dic(_pair.Key) = _pair.Value
            Next
        End If
        If Not String.IsNullOrEmpty(_Action) Then _dic("action") = _Action
        If Not String.IsNullOrEmpty(_window) AndAlso Not _dic.ContainsKey("window") Then _dic("window") = _window
        If Not String.IsNullOrEmpty(_entity) AndAlso Not _dic.ContainsKey("be") Then _dic("be") = _entity
        Return _dic
    End Function

    ''' <summary>The arguments that have a value (a new dictionary the caller may change).</summary>
    Public Function GetNonEmptyDictionary() As Dictionary(Of String, String)
        Dim _dic As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each _pair In GetDictionary()
            If Not String.IsNullOrEmpty(_pair.Value) Then _dic.Add(_pair.Key, _pair.Value)
        Next
        Return _dic
    End Function

    Public Function GetValueByKey(pKey As String, Optional pDefault As String = "") As String
        Dim _value As String = Nothing
        Return If(GetDictionary().TryGetValue(pKey, _value), _value, pDefault)
    End Function

    ''' <summary>The arguments that steer how a command runs rather than what it works on.</summary>
    Private Shared ReadOnly ControlKeys As String() = {"action", "window", "dialog", "be", "entity", "refresh", "show", "confirmation", "confirm", "pfconfirmation", "ack", "acknowledgement"}

    ''' <summary>The main parameter: the id when one is given, else the first argument with a value that is not a
    ''' control argument (action, window, refresh, ...).</summary>
    Public Function GetDefaultParameter() As String
        If Not String.IsNullOrEmpty(_ID) Then Return _ID
        For Each _pair In GetNonEmptyDictionary()
            If Not ControlKeys.Contains(_pair.Key, StringComparer.OrdinalIgnoreCase) Then Return _pair.Value
        Next
        Return String.Empty
    End Function

    ''' <summary>The business entity: the one attached, else the "be" (or "entity") argument, else the current one.</summary>
    Public Function GetEntityCode() As String
        If Not String.IsNullOrEmpty(_entity) Then Return _entity
        Dim _be = GetValueByKey("be", String.Empty)
        If String.IsNullOrEmpty(_be) Then _be = GetValueByKey("entity", String.Empty)
        If String.IsNullOrEmpty(_be) Then _be = Context.velvatixContext.CurrentBECode
        Return _be
    End Function

    ''' <summary>The question to ask before running: the "confirmation" (or "confirm", "pfconfirmation") argument.</summary>
    Public Function GetConfirmationText() As String
        For Each _key In ConfirmationKeys
            Dim _text = GetValueByKey(_key, String.Empty)
            If Not String.IsNullOrWhiteSpace(_text) Then Return _text
        Next
        Return String.Empty
    End Function

    ''' <summary>The message to show after running: the "ack" (or "acknowledgement") argument.</summary>
    Public Function GetAcknowledmentMsg() As String
        Dim _text = GetValueByKey("ack", String.Empty)
        If String.IsNullOrWhiteSpace(_text) Then _text = GetValueByKey("acknowledgement", String.Empty)
        Return _text
    End Function

    ''' <summary>The value the called part handed back (_output), as T; Nothing/default when none.</summary>
    Public Function GetOutputVariable(Of T)() As T
        If _output Is Nothing OrElse TypeOf _output Is DBNull Then Return Nothing
        If TypeOf _output Is T Then Return DirectCast(_output, T)
        Return CType(Microsoft.VisualBasic.CompilerServices.Conversions.ChangeType(_output, GetType(T)), T)
    End Function

    Private Shared ReadOnly ConfirmationKeys As String() = {"confirmation", "confirm", "pfconfirmation"}

    ''' <summary>The query string without its confirmation arguments, so that running it asks nothing.</summary>
    Public Shared Function SuppressConfirmationText(pUrlArgs As String) As String
        Return RemoveArguments(pUrlArgs, ConfirmationKeys)
    End Function

    ''' <summary>The query string without its "refresh" argument.</summary>
    Public Shared Function SuppressRefresh(pUrlArgs As String) As String
        Return RemoveArguments(pUrlArgs, {"refresh"})
    End Function

    Private Shared Function RemoveArguments(pUrlArgs As String, pKeys As String()) As String
        If String.IsNullOrEmpty(pUrlArgs) Then Return String.Empty
        Dim _kept = From _part In pUrlArgs.Split("&"c)
                    Let _key = _part.Split("="c)(0).Trim()
                    Where Not pKeys.Contains(_key, StringComparer.OrdinalIgnoreCase)
                    Select _part
        Return String.Join("&", _kept)
    End Function
#End Region

#Region " Text forms "
    ''' <summary>The command as a link: lanletec://SHORTCUT?k=v&amp;...</summary>
    Public Function UrlCommand() As String
        Return ToUrlCommandString(True)
    End Function

    ''' <summary>The command as text: "SHORTCUT?k=v&amp;..." preceded by lanletec:// when pWithScheme.</summary>
    Public Function ToUrlCommandString(pWithScheme As Boolean) As String
        Dim _dic = GetNonEmptyDictionary()
        If Not String.IsNullOrEmpty(_ID) AndAlso Not _dic.ContainsValue(_ID) Then
            ' The id goes first: it is the default parameter of the command read back from the text.
            Dim _withId As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {{"id", _ID}}
            _withId.Merge(_dic, False)
            _dic = _withId
        End If
        Dim _text = If(pWithScheme, UrlScheme, String.Empty) & _shortCut
        Dim _args = _dic.ToParametersString()
        If Not String.IsNullOrEmpty(_args) Then _text &= "?" & _args
        Return _text
    End Function

    ''' <summary>A readable listing of the command: shortcut, id, arguments, attached object and alert text.</summary>
    Public Function Dump() As String
        Dim _sb As New System.Text.StringBuilder
        _sb.AppendLine(String.Format("Command: {0}", _shortCut))
        If Not String.IsNullOrEmpty(_ID) Then _sb.AppendLine(String.Format("Id: {0}", _ID))
        For Each _pair In GetDictionary()
            _sb.AppendLine(String.Format("  {0} = {1}", _pair.Key, _pair.Value))
        Next
        If _bo IsNot Nothing Then _sb.AppendLine(String.Format("Object: {0}", _bo.GetType().FullName))
        If Not String.IsNullOrEmpty(_AlertText) Then _sb.AppendLine(String.Format("Alert: {0}", _AlertText))
        Return _sb.ToString()
    End Function

    Public Overrides Function ToString() As String
        Return ToUrlCommandString(True)
    End Function
#End Region

#Region " Factories "
    ''' <summary>The command of a link: "lanletec://DQUI?REFERENCE=1" or "phoebus://DDBL?v45=1" gives shortcut DQUI/DDBL and the query as arguments.</summary>
    Public Shared Function NewArgsFromURLLink(pUrl As String) As velvatixCmdArgs
        Dim _args As New velvatixCmdArgs()
        If Not String.IsNullOrWhiteSpace(pUrl) Then _args.ParseLink(pUrl)
        Return _args
    End Function

    ''' <summary>A text alert: the text is pFormat formatted with pParams (when any).</summary>
    Public Shared Function NewTextAlert(pFormat As String, ParamArray pParams() As Object) As velvatixCmdArgs
        Dim _text = If(pParams Is Nothing OrElse pParams.Length = 0, pFormat, String.Format(pFormat, pParams))
        Return New velvatixCmdArgs(TextAlertCmd) With {._OriginalText = pFormat, ._AlertText = _text, .Caption = SatResourceProxy.ResStr("Information")}
    End Function

    ''' <summary>An alert that offers a file the program has written (opening the alert opens the file).</summary>
    Public Shared Function NewFileAlert(pFileName As String) As velvatixCmdArgs
        Return New velvatixCmdArgs(FileAlertCmd, pFileName) With {
            ._OriginalText = "File {0} is ready",
            ._AlertText = String.Format(SatResourceProxy.ResStr("File {0} is ready"), IO.Path.GetFileName(pFileName)),
            .Caption = SatResourceProxy.ResStr("File")}
    End Function

    ''' <summary>A file alert for a report or form template, so that the user can download and edit it.</summary>
    Public Shared Function DownloadTemplateFileAlert(pTemplateFile As String) As velvatixCmdArgs
        Dim _args = NewFileAlert(pTemplateFile)
        _args._OriginalText = "Template {0}"
        _args._AlertText = String.Format(SatResourceProxy.ResStr("Template {0}"), IO.Path.GetFileName(pTemplateFile))
        _args.Caption = SatResourceProxy.ResStr("Template")
        Return _args
    End Function

    ''' <summary>An alert about data read or transferred; the data (a list or a table) is attached as the BO.</summary>
    Public Shared Function NewDataTransferAlert(pData As Object, pFormat As String, ParamArray pParams() As Object) As velvatixCmdArgs
        Dim _args = NewTextAlert(pFormat, pParams)
        _args._shortCut = DataAlertCmd
        _args._bo = pData
        _args.Caption = SatResourceProxy.ResStr("Data transfer")
        Return _args
    End Function

    ''' <summary>An alert that links to data: opening it runs pLink; pTitle is its caption, pFormat/pParams its text.</summary>
    Public Shared Function LinkToData(pLink As String, pTitle As String, pFormat As String, ParamArray pParams() As Object) As velvatixCmdArgs
        Dim _args = NewArgsFromURLLink(pLink)
        _args.Caption = pTitle
        _args._OriginalText = pFormat
        _args._AlertText = If(pParams Is Nothing OrElse pParams.Length = 0, pFormat, String.Format(pFormat, pParams))
        Return _args
    End Function

    ''' <summary>An error alert for an exception: its message is the text, the exception the BO.</summary>
    Public Shared Function NewErrorAlert(pException As Exception) As velvatixCmdArgs
        Dim _message = If(pException Is Nothing, String.Empty, pException.Message)
        Return New velvatixCmdArgs(ErrorAlertCmd) With {._bo = pException, ._OriginalText = _message, ._AlertText = _message, .Caption = SatResourceProxy.ResStr("Error")}
    End Function
#End Region

End Class
