''' <summary>
''' Checks a license key typed by the user and records the outcome in frmMain.blnLicenseOK. Load
''' resets the flag to False, and this form sets it True only when OK gets a matching key or
''' reevaluation is confirmed. A matching key is encrypted, prefixed with "***" and written to
''' License.dat under AppPath in Shift-JIS. Errors go to SystemError, which logs through
''' WriteTraceLog and shows a message box.
''' </summary>
Public Class frmLicense

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim strC, strM As String
        With New StackTrace(False)
            strC = .GetFrame(0).GetMethod.ReflectedType.FullName
            strM = .GetFrame(0).GetMethod.Name
        End With
        Try
            ' The input must equal Licensekey1 followed directly by Licensekey2, with no
            ' separator.
            If Me.txtLicense.Text = Licensekey1 & Licensekey2 Then
                Dim s1 As String = "***" & clsCriptDes3.CryptDesStrs(Me.txtLicense.Text, True, "CRYPT_KEY_PLACEHOLDER")
                Dim sw As System.IO.StreamWriter = Nothing
                ' A failure to write License.dat is caught here without a message, so the code
                ' after this block still sets the flag and shows the OK message.
                Try
                    sw = New System.IO.StreamWriter(AppPath & "License.dat", False, System.Text.Encoding.GetEncoding("Shift-JIS"))
                    sw.WriteLine(s1)
                Catch ex As Exception
                Finally
                    If sw Is Nothing = False Then
                        sw.Close()
                    End If
                End Try
                frmMain.blnLicenseOK = True
                WriteTraceLog(strC & "." & strM & "-----License Key OK-----", Nothing)
                MessageBox.Show("License Key OK...               ", ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                WriteTraceLog(strC & "." & strM & "-----License Key NG-----", Nothing)
                MessageBox.Show("License Key NG...               ", ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            ' The form closes after either outcome, so retrying a wrong key means opening it
            ' again.
            Me.Close()
        Catch ex As Exception
            SystemError(strC & "." & strM, ex)
        End Try
    End Sub

    Private Sub frmLicense_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strC, strM As String
        With New StackTrace(False)
            strC = .GetFrame(0).GetMethod.ReflectedType.FullName
            strM = .GetFrame(0).GetMethod.Name
        End With
        Try
            ' Resetting at each load means the flag reflects only what happens in this session of
            ' the form.
            frmMain.blnLicenseOK = False
            Me.txtLicense.Text = ""
        Catch ex As Exception
            SystemError(strC & "." & strM, ex)
        End Try
    End Sub

    Private Sub reevaluation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles reevaluation.Click
        Dim strC, strM As String
        With New StackTrace(False)
            strC = .GetFrame(0).GetMethod.ReflectedType.FullName
            strM = .GetFrame(0).GetMethod.Name
        End With
        Try
            ' Only a Yes answer calls SetLicEva(True), sets the flag and closes; No leaves the
            ' form open.
            If MessageBox.Show("再評価しますか？　　　　　　" & vbCrLf & "(Do you reevaluate it?)    ", ProgTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                Call SetLicEva(True)
                MessageBox.Show("再評価設定しました。       " & vbCrLf & "(Reevaluation setting. OK!!)    ", ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                frmMain.blnLicenseOK = True
                Me.Close()
            End If
        Catch ex As Exception
            SystemError(strC & "." & strM, ex)
        End Try
    End Sub

#Region "EvtError"
    ''' <summary>
    ''' Shortcut that always shows the error message.
    ''' </summary>
    Private Sub SystemError(ByVal funcnm As String, ByVal ex As Exception)
        Call SystemError(funcnm, ex, True)
    End Sub

    ''' <summary>
    ''' Any failure while logging or displaying is discarded, so error reporting never raises out of
    ''' a handler.
    ''' </summary>
    Private Sub SystemError(ByVal funcnm As String, ByVal ex As Exception, ByVal dsp As Boolean)
        Try
            Call WriteTraceLog(funcnm, ex)
            If dsp = True Then
                MessageBox.Show("<System Error>" & vbCrLf & funcnm & "  " & vbCrLf & vbCrLf & ex.Message, ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex2 As Exception
        End Try
    End Sub
#End Region

End Class
