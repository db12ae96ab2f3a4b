''' <summary>
''' Lets the user pick one entry from the records listed in frmMain.colSelectDat and returns the
''' choice through frmMain.intSelectDat. Load resets that value to 0 and fills a three-column grid
''' with each entry's index, formatted timestamp and name taken from frmMain.colSiteList. The select
''' button, a double-click and Enter in the grid all just close the form, and the closing handler
''' reads the current row's index back. Each handler wraps its work in Try/Catch and passes failures
''' to SystemError, which logs them and shows a message box.
''' </summary>
Public Class frmSelect

    Private Sub frmSelect_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Frame 0 is this method, so its class and method names label any error passed to
        ' SystemError; every handler below opens the same way.
        Dim st As New System.Diagnostics.StackTrace(False)
        Dim clsname As String = st.GetFrame(0).GetMethod.ReflectedType.FullName
        Dim funcnm As String = st.GetFrame(0).GetMethod.Name

        Try
            Text = "Please select data for " & clsMain.ProgTitle

            '選択データNoの初期化
            frmMain.intSelectDat = 0

            dgvList.Rows.Clear()

            ' colSelectDat is indexed from 1, so entry i goes into grid row i - 1.
            For i As Integer = 1 To frmMain.colSelectDat.Count
                Dim intIdx As Integer = Int(frmMain.colSelectDat(i))
                Dim sDtime As String = frmMain.colSiteList(intIdx)(1)(19)
                ' Field 19 must hold at least 14 digits laid out as yyyyMMddHHmmss, which becomes
                ' yyyy/MM/dd HH:mm:ss; a shorter string makes Substring throw, and the Catch below
                ' reports it.
                sDtime = sDtime.Substring(0, 4) & "/" & sDtime.Substring(4, 2) & "/" & sDtime.Substring(6, 2) & " " & sDtime.Substring(8, 2) & ":" & sDtime.Substring(10, 2) & ":" & sDtime.Substring(12, 2)
                Dim sName As String = frmMain.colSiteList(intIdx)(1)(10)

                dgvList.Rows.Add()
                ' Column 0 keeps the index into colSiteList, which the closing handler reads back
                ' as the selection.
                dgvList.Rows(i - 1).Cells(0).Value = intIdx
                dgvList.Rows(i - 1).Cells(1).Value = sDtime
                dgvList.Rows(i - 1).Cells(2).Value = sName
            Next

            ' With no entries the form closes at once, leaving intSelectDat at 0.
            If dgvList.Rows.Count > 0 Then
                dgvList.CurrentCell = dgvList.Rows(0).Cells(0)
                dgvList.Focus()
            Else
                Me.Close()
            End If

        Catch ex As Exception
            SystemError(clsname & "." & funcnm, ex)
        End Try
    End Sub

    Private Sub frmSelect_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Dim st As New System.Diagnostics.StackTrace(False)
        Dim clsname As String = st.GetFrame(0).GetMethod.ReflectedType.FullName
        Dim funcnm As String = st.GetFrame(0).GetMethod.Name

        Try
            ' Every way of closing, including the title-bar close button, passes through here, so
            ' the current row's No. always becomes the selection; with no row it stays 0.
            If Not dgvList.CurrentRow Is Nothing Then frmMain.intSelectDat = Int(dgvList.CurrentRow.Cells(0).Value)
            dgvList.Focus()

        Catch ex As Exception
            SystemError(clsname & "." & funcnm, ex)
        End Try
    End Sub

    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        Dim st As New System.Diagnostics.StackTrace(False)
        Dim clsname As String = st.GetFrame(0).GetMethod.ReflectedType.FullName
        Dim funcnm As String = st.GetFrame(0).GetMethod.Name

        Try
            Me.Close()

        Catch ex As Exception
            SystemError(clsname & "." & funcnm, ex)
        End Try
    End Sub

    Private Sub dgvList_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvList.CellDoubleClick
        Dim st As New System.Diagnostics.StackTrace(False)
        Dim clsname As String = st.GetFrame(0).GetMethod.ReflectedType.FullName
        Dim funcnm As String = st.GetFrame(0).GetMethod.Name

        Try
            Me.Close()

        Catch ex As Exception
            SystemError(clsname & "." & funcnm, ex)
        End Try
    End Sub

    Private Sub dgvList_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgvList.KeyDown
        Dim st As New System.Diagnostics.StackTrace(False)
        Dim clsname As String = st.GetFrame(0).GetMethod.ReflectedType.FullName
        Dim funcnm As String = st.GetFrame(0).GetMethod.Name

        Try
            If e.KeyCode = Keys.Enter Then
                ' Marking the key handled stops the grid's default Enter move to the next row, so
                ' the row that was highlighted when Enter was pressed becomes the selection.
                e.Handled = True
                Me.Close()
            End If

        Catch ex As Exception
            SystemError(clsname & "." & funcnm, ex)
        End Try
    End Sub

    ''' <summary>
    ''' The two-argument form always shows the message box as well as logging.
    ''' </summary>
    Private Sub SystemError(ByVal funcnm As String, ByVal ex As Exception)
        SystemError(funcnm, ex, True)
    End Sub

    Private Sub SystemError(ByVal funcnm As String, ByVal ex As Exception, ByVal dsp As Boolean)
        ' Any failure while logging or showing the message is swallowed, so reporting an error
        ' never raises a new one out of a handler.
        Try
            modLog.WriteTraceLog(funcnm, ex)

            If dsp = True Then
                MessageBox.Show("<System Error>" & vbNewLine & funcnm & "  " & vbNewLine & vbNewLine & ex.Message, clsMain.ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

        Catch ex2 As Exception
        End Try
    End Sub
End Class
