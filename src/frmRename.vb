''' <summary>
''' Edits a title passed through frmMain. On load it copies strRenameTitle into the text box and
''' clears blnRenameOK; OK writes the text back and sets the flag before closing. The caller should
''' read strRenameTitle only when blnRenameOK is True, since closing any other way leaves the flag
''' False and the title unchanged.
''' </summary>
Public Class frmRename

    Private Sub frmRename_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim clsname As String
        Dim funcnm As String
        Dim st As New StackTrace(False)
        clsname = st.GetFrame(0).GetMethod.ReflectedType.FullName
        funcnm = st.GetFrame(0).GetMethod.Name
        Try

            ' Cleared on each load, so a True left from an earlier rename cannot survive a cancel.
            frmMain.blnRenameOK = False
            txtTitle.Text = frmMain.strRenameTitle

        Catch ex As Exception
            Call SystemError(clsname & "." & funcnm, ex)
        End Try
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles btnOK.Click
        Dim clsname As String
        Dim funcnm As String
        Dim st As New StackTrace(False)
        clsname = st.GetFrame(0).GetMethod.ReflectedType.FullName
        funcnm = st.GetFrame(0).GetMethod.Name
        Try

            ' Written back exactly as typed, with no trimming or empty check, so an empty title is
            ' accepted.
            frmMain.strRenameTitle = txtTitle.Text
            frmMain.blnRenameOK = True
            Me.Close()

        Catch ex As Exception
            Call SystemError(clsname & "." & funcnm, ex)
        End Try
    End Sub

    Private Sub SystemError(ByVal funcnm As String, ByVal ex As System.Exception)
        Call SystemError(funcnm, ex, True)
    End Sub
    ''' <summary>
    ''' Logs first, then shows the message only when dsp is True; exceptions from either step are
    ''' swallowed.
    ''' </summary>
    Private Sub SystemError(ByVal funcnm As String, ByVal ex As System.Exception, ByVal dsp As Boolean)
        Try
            modLog.WriteTraceLog(funcnm, ex)
            If dsp Then
                MessageBox.Show("<System Error>" & vbCrLf & funcnm & "  " & vbCrLf & vbCrLf & ex.Message, clsMain.ProgTitle, _
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex2 As Exception
        End Try
    End Sub

End Class
