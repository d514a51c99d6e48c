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
    ' An .xlt file is deleted as soon as the launch call returns. Process.Start does not wait
    ' for the opened program.
    If filename.MatchesRegExp("xlt$", True) Then
      My.Computer.FileSystem.DeleteFile(filename)
    End If
  End Sub


  Public Sub Process_Start(executable As String, Args As String)
    Process.Start(executable, Args)
  End Sub
End Module
