Imports System.Windows.Forms.WebBrowser
Imports System.Web
Imports System.Web.Configuration
Imports System.Security.Cryptography.HashAlgorithm
Imports mshtml
Imports System.runtime.InteropServices
Imports System.Security.Cryptography

Public Class frmPasswd

    ''' <summary>
    ''' Load prepares one of two modes, chosen by frmMain.blnPasswdSet: when False only the first
    ''' box is enabled, so the dialog just checks an entered password; when True both boxes are
    ''' enabled, so a password and its confirmation can be entered and stored.
    ''' </summary>
    Private Sub frmPasswd_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim clsname As String
        Dim funcnm As String
        ' Frame 0 of the stack trace is the current method, so clsname and funcnm name this class
        ' and handler for the error log without hard-coding them; every handler here repeats this
        ' pattern.
        Dim st As New StackTrace(False)
        clsname = st.GetFrame(0).GetMethod.ReflectedType.FullName
        funcnm = st.GetFrame(0).GetMethod.Name
        Try
            'init
            txtPasswd1.Focus()
            txtPasswd1.Text = ""
            txtPasswd2.Text = ""
            'paswd set
            frmMain.blnPasswdOK = False
            If Not frmMain.blnPasswdSet Then
                'paswd not set yet.
                Me.Text = "Please input a password for " & clsMain.ProgTitle
                txtPasswd2.Enabled = False
                lblPasswd2.Enabled = False
            Else
                ' A stored value equal to NONPASS means no password is held yet, so the title asks
                ' for a password rather than a new one.
                If clsEnv.Fields.Password = clsEnv.NONPASS Then
                    Me.Text = "Please input a password for " & clsMain.ProgTitle
                Else
                    Me.Text = "Please input a New password for " & clsMain.ProgTitle
                End If
                txtPasswd2.Enabled = True
                lblPasswd2.Enabled = True
            End If
            txtPasswd1.Focus()
        Catch ex As Exception
            Call SystemError(clsname & "." & funcnm, ex)
        End Try
    End Sub

    Private Sub frmPasswd_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Dim clsname As String
        Dim funcnm As String
        Dim st As New StackTrace(False)
        clsname = st.GetFrame(0).GetMethod.ReflectedType.FullName
        funcnm = st.GetFrame(0).GetMethod.Name
        Try

            'Paswd win
            txtPasswd1.Focus()

        Catch ex As Exception
            Call SystemError(clsname & "." & funcnm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' In set mode the two boxes must match before the prefixed text is passed to CryptDesStrs with
    ''' True and the fixed key, and the result is stored. In check mode the stored value goes
    ''' through CryptDesStrs with False and the same key, and is compared with the same prefix plus
    ''' the input.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles btnOK.Click
        Dim clsname As String
        Dim funcnm As String
        Dim st As New StackTrace(False)
        clsname = st.GetFrame(0).GetMethod.ReflectedType.FullName
        funcnm = st.GetFrame(0).GetMethod.Name
        Try

            If frmMain.blnPasswdSet Then
                If txtPasswd1.Text <> txtPasswd2.Text Then
                    'Error
                    MessageBox.Show("Password(confirm) is different from password.      ", clsMain.ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    txtPasswd2.SelectAll()
                    txtPasswd2.Focus()
                    Exit Sub
                End If

                'New password set
                clsEnv.Fields.Password = clsCriptDes3.CryptDesStrs("**********" & txtPasswd1.Text, True, "20050530")
                ' Serialized right after the assignment, so the saved settings hold the new value
                ' before the form closes.
                clsEnv.serialize()
                frmMain.blnPasswdOK = True

                'NG
                clsEnv.PassCheckOk = False
                'End
                Me.Close()

            Else
                '
                If clsEnv.Fields.Password <> clsEnv.NONPASS Then
                    ' For example, input abc passes only when the stored value comes back as the
                    ' prefix followed by abc.
                    If clsCriptDes3.CryptDesStrs(clsEnv.Fields.Password, False, "20050530") <> "**********" & txtPasswd1.Text Then
                        MessageBox.Show("Password error...          ", clsMain.ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        ' On a mismatch the dialog stays open with the text selected for retyping,
                        ' and blnPasswdOK stays False.
                        txtPasswd1.SelectAll()
                        txtPasswd1.Focus()
                    Else
                        'password OK
                        frmMain.blnPasswdOK = True
                        Me.Close()
                    End If
                Else
                    'password OK
                    frmMain.blnPasswdOK = True
                    Me.Close()
                End If

            End If

        Catch ex As Exception
            Call SystemError(clsname & "." & funcnm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' In check mode, Enter submits only from the first box. In set mode, Enter in the first box
    ''' moves to the confirmation box, and Enter in the confirmation box submits. btnOK_Click is
    ''' called with Nothing arguments, which it never reads.
    ''' </summary>
    Private Sub frmPasswd_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim clsname As String
        Dim funcnm As String
        Dim st As New StackTrace(False)
        clsname = st.GetFrame(0).GetMethod.ReflectedType.FullName
        funcnm = st.GetFrame(0).GetMethod.Name
        Try

            If e.KeyCode = Keys.Enter Then
                'ENT key
                If (Not frmMain.blnPasswdSet) Then
                    If txtPasswd1.Focused Then
                        btnOK_Click(Nothing, Nothing)
                    End If
                    'password
                ElseIf txtPasswd2.Focused Then
                    btnOK_Click(Nothing, Nothing)
                ElseIf txtPasswd1.Focused Then
                    txtPasswd2.Focus()
                End If
            End If

        Catch ex As Exception
            Call SystemError(clsname & "." & funcnm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' This overload always shows the message. In the three-argument form, the log is written first
    ''' and any exception from logging or the message box is swallowed, so reporting never throws
    ''' back into a handler.
    ''' </summary>
    Private Sub SystemError(ByVal funcnm As String, ByVal ex As System.Exception)
        Call SystemError(funcnm, ex, True)
    End Sub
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
