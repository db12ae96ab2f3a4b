' Loads one entry of frmMain.colSiteList, chosen by frmMain.intEditData, into the grid dgvList
' with one row per inner item, and writes the edited cells back when Save is clicked.
' frmMain.blnEditDataOK is cleared on load and set only after a completed save, so the caller can
' tell saved edits from a form closed any other way. Load and save share the same mapping of
' 1-based collection indexes to 0-based grid rows. Both handlers pass any exception to
' SystemError.
Imports System.Windows.Forms

Public Class frmEditData

    'Load
    Private Sub frmEditData_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim sClss As String
        Dim sFunc As String

        ' Frame 0 is the current method, so its class and name form the "Class.Method" label given
        ' to SystemError.
        Dim sTrc As New StackTrace(False)

        sClss = sTrc.GetFrame(0).GetMethod().ReflectedType.FullName
        sFunc = sTrc.GetFrame(0).GetMethod().Name

        Try
            Dim intCnt As Integer

            ' Cleared first, so closing the form without saving, or a failed load, leaves the flag
            ' False.
            frmMain.blnEditDataOK = False

            'form text
            Me.Text = "Please edit saved web form data for " & clsMain.ProgTitle

            'set wordwrap
            Me.dgvList.Columns(6).DefaultCellStyle.WrapMode = DataGridViewTriState.True

            dgvList.Rows.Clear()

            ' Collection items run 1 to Count while grid rows run 0 to Count - 1, hence intCnt - 1
            ' throughout; three items fill rows 0, 1 and 2.
            For intCnt = 1 To frmMain.colSiteList(frmMain.intEditData).Count

                dgvList.Rows.Add()

                ' Only the first row shows columns 0 and 1; every later row leaves them empty and
                ' read-only.
                If intCnt = 1 Then

                    dgvList.Rows(intCnt - 1).Cells(0).Value = frmMain.colSiteList(frmMain.intEditData)(intCnt)(0)

                    dgvList.Rows(intCnt - 1).Cells(1).Value = frmMain.colSiteList(frmMain.intEditData)(intCnt)(1)

                Else

                    dgvList.Rows(intCnt - 1).Cells(0).ReadOnly = True
                    dgvList.Rows(intCnt - 1).Cells(1).ReadOnly = True

                End If

                dgvList.Rows(intCnt - 1).Cells(2).Value = frmMain.colSiteList(frmMain.intEditData)(intCnt)(2)

                dgvList.Rows(intCnt - 1).Cells(3).Value = frmMain.colSiteList(frmMain.intEditData)(intCnt)(3)

                dgvList.Rows(intCnt - 1).Cells(4).Value = frmMain.colSiteList(frmMain.intEditData)(intCnt)(4)

                dgvList.Rows(intCnt - 1).Cells(5).Value = frmMain.colSiteList(frmMain.intEditData)(intCnt)(5)

                dgvList.Rows(intCnt - 1).Cells(6).Value = frmMain.colSiteList(frmMain.intEditData)(intCnt)(6)

                dgvList.Rows(intCnt - 1).Cells(7).Value = frmMain.colSiteList(frmMain.intEditData)(intCnt)(7)

                ' An empty value in column 7 locks the cell, so the user cannot set a value where
                ' none was stored.
                If dgvList.Rows(intCnt - 1).Cells(7).Value = "" Then
                    dgvList.Rows(intCnt - 1).Cells(7).ReadOnly = True
                End If


            Next

        Catch ex As Exception
            'system error
            SystemError(sClss & "." & sFunc, ex)
        End Try

    End Sub


    'save list
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click

        Dim sClss As String
        Dim sFunc As String

        Dim sTrc As New StackTrace(False)

        sClss = sTrc.GetFrame(0).GetMethod().ReflectedType.FullName
        sFunc = sTrc.GetFrame(0).GetMethod().Name

        Try


            Dim intCnt As Integer

            For intCnt = 1 To frmMain.colSiteList(frmMain.intEditData).Count

                ' Row intCnt - 1 is written back to item intCnt, the same mapping the load uses.
                frmMain.colSiteList(frmMain.intEditData)(intCnt)(0) = dgvList.Rows(intCnt - 1).Cells(0).Value

                frmMain.colSiteList(frmMain.intEditData)(intCnt)(1) = dgvList.Rows(intCnt - 1).Cells(1).Value

                frmMain.colSiteList(frmMain.intEditData)(intCnt)(2) = dgvList.Rows(intCnt - 1).Cells(2).Value

                frmMain.colSiteList(frmMain.intEditData)(intCnt)(3) = dgvList.Rows(intCnt - 1).Cells(3).Value

                frmMain.colSiteList(frmMain.intEditData)(intCnt)(4) = dgvList.Rows(intCnt - 1).Cells(4).Value

                frmMain.colSiteList(frmMain.intEditData)(intCnt)(5) = dgvList.Rows(intCnt - 1).Cells(5).Value

                frmMain.colSiteList(frmMain.intEditData)(intCnt)(6) = dgvList.Rows(intCnt - 1).Cells(6).Value

                ' Column 7 starts as "" and becomes Boolean True or False only when the cell text
                ' is "true" or "false" in any letter case, so an empty or other value saves as "".
                frmMain.colSiteList(frmMain.intEditData)(intCnt)(7) = ""

                If dgvList.Rows(intCnt - 1).Cells(7).Value IsNot Nothing Then

                    If dgvList.Rows(intCnt - 1).Cells(7).Value.ToString.ToLower = "true" Then

                        frmMain.colSiteList(frmMain.intEditData)(intCnt)(7) = True

                    ElseIf dgvList.Rows(intCnt - 1).Cells(7).Value.ToString.ToLower = "false" Then

                        frmMain.colSiteList(frmMain.intEditData)(intCnt)(7) = False

                    End If

                End If

            Next

            ' Reached only after every row is copied; an exception skips both this flag and the
            ' close, leaving the form open.
            frmMain.blnEditDataOK = True

            Me.Close()

        Catch ex As Exception
            'system error
            SystemError(sClss & "." & sFunc, ex)
        End Try

    End Sub

#Region "error syslog"
    'system error
    Private Sub SystemError(ByVal funcnm As String, ByVal ex As Exception)

        ' This overload always shows the message box as well as logging.
        SystemError(funcnm, ex, True)

    End Sub

    'system error
    Private Sub SystemError(ByVal funcnm As String, ByVal ex As Exception, ByVal dsp As Boolean)

        ' Any failure while logging or showing the message is caught here, so the error handler
        ' never throws into the caller's Catch block.
        Try

            'write log
            WriteTraceLog(funcnm, ex)


            If dsp = True Then

                'system error display
                MessageBox.Show("<System Error>" & vbCrLf & funcnm & "  " & vbCrLf & vbCrLf & ex.Message, _
                              clsMain.ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)

            End If


        Catch ex2 As Exception
            '無処理
        End Try

    End Sub
#End Region

End Class
