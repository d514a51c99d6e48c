''' <summary>
''' Asks the user for a PNG image file and loads it, returning Nothing when no name is given or
''' loading fails; failures are logged, not raised.
''' </summary>
Module AskImageFile
    Public Function SelectImage() As System.Drawing.Image
        Try
            Dim txt As String = Helper.FileName.AskImportFileName("Image file", "*.png", Helper.SatResourceProxy.ResStr("Select image file"), "")
            If Not String.IsNullOrEmpty(txt) Then
                Return Image.FromFile(txt)
            End If
        Catch ex As Exception
            Helper.TextLogger.Log(ex)
        End Try
        Return Nothing
    End Function
End Module
