''' <summary>
''' Program entry point: logs start, runs the message loop on frmMain until that form closes, then
''' logs the end. Any exception escaping the loop goes to SystemError, which logs it and shows a
''' message box unless dsp is False.
''' </summary>
Public Class clsMain

    ''' <summary>
    ''' clsEnv also uses this as the caption of its message boxes.
    ''' </summary>
    Public Shared ProgTitle As String = "WebFormInput"
    Public Shared IeAddTitle As String = vbTab & " - WebFormInput"

    Public Shared AppPath As String = AppDomain.CurrentDomain.BaseDirectory

#Region " Main "

    Public Shared Sub Main()
        Dim mt As System.Diagnostics.StackTrace _
            = New System.Diagnostics.StackTrace(False)
        Dim clnm As String = mt.GetFrame(0).GetMethod().ReflectedType.FullName
        Dim mtnm As String = mt.GetFrame(0).GetMethod().Name
        Try
            WriteTraceLog(clnm + "." + mtnm + "-----START-----", Nothing)

            ' Blocks until frmMain closes, so END is logged only after a normal exit.
            Application.Run(frmMain)
            WriteTraceLog(clnm + "." + mtnm + "-----E N D-----", Nothing)
        Catch ex As Exception
            SystemError(clnm + "." + mtnm, ex)
        End Try
    End Sub

#End Region

#Region " Main Function "


    Private Shared Sub SystemError(ByVal funcnm As String, ByVal ex As Exception)
        SystemError(funcnm, ex, True)
    End Sub

    Private Shared Sub SystemError(ByVal funcnm As String, ByVal ex As Exception, ByVal dsp As Boolean)
        Try
            WriteTraceLog(funcnm, ex)
            If dsp Then
                ' The empty Catch below keeps a failure in reporting from throwing out of
                ' SystemError.
                MessageBox.Show("<System Error>" + vbCrLf + funcnm + "  " + vbCrLf + vbCrLf + ex.Message, ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch rex As Exception
        End Try
    End Sub

#End Region

End Class
