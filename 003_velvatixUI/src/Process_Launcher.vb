Imports velvatix.Helper.Context
Imports System.Diagnostics
Imports velvatix.Helper

Friend Module Process_Launcher
  Public Sub Process_Start(filename As String)
    ' In Excel add-in context, workbooks open in Excel itself. The path is quoted so a path with
    ' spaces stays one argument.
    If velvatixContext.IsExcelAddin() AndAlso filename.MatchesRegExp("xls$|xlsx$|xlt$", True) Then
      Process.Start("Excel.exe", String.Format("""{0}""", filename))
    Else
      Process.Start(filename)
    End If
    ' An .xlt file is deleted when this program exits. Process.Start does not wait
    ' for the opened program.
    If filename.MatchesRegExp("xlt$", True) Then
      AddHandler AppDomain.CurrentDomain.ProcessExit,
        Sub(sender, e)
          Try
            My.Computer.FileSystem.DeleteFile(filename)
          Catch ex As Exception
          End Try
        End Sub
    End If
  End Sub


  Public Sub Process_Start(executable As String, Args As String)
    Process.Start(executable, Args)
  End Sub
End Module
