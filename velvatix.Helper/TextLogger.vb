Imports System.IO

''' <summary>The program's log: lines with time stamps in a file per day in the user's Logs folder.</summary>
''' <remarks>Lines are buffered and written by Flush (and when the program ends); Debug lines are kept only in debug mode.</remarks>
Public NotInheritable Class TextLogger
    Private Shared ReadOnly _lock As New Object
    Private Shared ReadOnly _pending As New List(Of String)
    Private Shared _hooked As Boolean

    Private Sub New()
    End Sub

    ''' <summary>The file today's lines go to.</summary>
    Public Shared ReadOnly Property LogFileName As String
        Get
            Return Path.Combine(FileRepository.GetFolder(FileRepositorySubFolder.Logs), String.Format("velvatix_{0:yyyyMMdd}.log", Now))
        End Get
    End Property

    Public Shared Sub Log(pFormat As String, ParamArray pParams() As Object)
        Write("INFO", If(pParams Is Nothing OrElse pParams.Length = 0, pFormat, String.Format(pFormat, pParams)))
    End Sub

    ''' <summary>Logs the exception with its inner exceptions and stack.</summary>
    Public Shared Sub Log(pException As Exception)
        If pException Is Nothing Then Return
        Dim _text As String = String.Empty
        pException.Dump(_text)
        Write("ERROR", _text.TrimEnd())
    End Sub

    ''' <summary>Logs a line only in debug mode (velvatixContext.DebugMode).</summary>
    Public Shared Sub Debug(pFormat As String, ParamArray pParams() As Object)
        If Not Context.velvatixContext.DebugMode Then Return
        Write("DEBUG", If(pParams Is Nothing OrElse pParams.Length = 0, pFormat, String.Format(pFormat, pParams)))
    End Sub

    Public Shared Sub Debug(pValue As Object)
        If Not Context.velvatixContext.DebugMode Then Return
        Write("DEBUG", If(pValue Is Nothing, String.Empty, pValue.ToString()))
    End Sub

    Private Shared Sub Write(pLevel As String, pText As String)
        Dim _line = String.Format("{0:yyyy-MM-dd HH:mm:ss.fff} {1} {2}", Now, pLevel, pText)
        System.Diagnostics.Trace.WriteLine(_line)
        SyncLock _lock
            _pending.Add(_line)
            If Not _hooked Then
                AddHandler AppDomain.CurrentDomain.ProcessExit, Sub() Flush()
                _hooked = True
            End If
            If _pending.Count >= 100 OrElse pLevel = "ERROR" Then FlushPending()
        End SyncLock
    End Sub

    ''' <summary>Writes the buffered lines to the log file.</summary>
    Public Shared Sub Flush()
        SyncLock _lock
            FlushPending()
        End SyncLock
    End Sub

    Private Shared Sub FlushPending()
        If _pending.Count = 0 Then Return
        Try
            File.AppendAllLines(LogFileName, _pending)
            _pending.Clear()
        Catch ex As IOException
            ' The lines stay buffered for the next flush.
        End Try
    End Sub
End Class
