''' <summary>
''' Trace log: one time-stamped line a call, with the exception's message and stack when one is
''' given, appended to WebFormInput.log in the program folder. It never throws.
''' </summary>
Module modLog

    Public Sub WriteTraceLog(ByVal message As String, ByVal ex As Exception)
        Try
            Dim strLine As String = Now.ToString("yyyy/MM/dd HH:mm:ss.fff") & vbTab & message
            If ex IsNot Nothing Then
                strLine = strLine & vbTab & ex.Message & vbCrLf & ex.StackTrace
            End If
            System.IO.File.AppendAllText(clsMain.AppPath & clsMain.ProgTitle & ".log", strLine & vbCrLf)
        Catch ex2 As Exception
        End Try
    End Sub

End Module
