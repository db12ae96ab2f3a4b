' Lets the user edit a two-column list of focused-text entries in a grid and write it back to a
' file. On load, the grid is filled from frmMain.colFcusList, a 1-based collection whose items
' each supply two values. The insert and delete buttons change rows around the current row. The
' save button rewrites Dat\Fcus.lst under AppPath from the grid. Every handler records its own
' class and method name from a stack frame and passes any exception to SystemError, which logs it
' through WriteTraceLog and shows a message box.
Imports System
Imports System.IO
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Diagnostics
Public Class frmFocused

    Private Sub frmFocused_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strC, strM As String
        ' Frame 0 of a trace built here is this handler itself, so strC and strM give the class
        ' full name and method name used as the error label.
        With New StackTrace(False)
            strC = .GetFrame(0).GetMethod.ReflectedType.FullName
            strM = .GetFrame(0).GetMethod.Name
        End With
        Dim intLoop As Integer
        Try
            Me.Text = "Please edit data to input focused text for " & ProgTitle

            ' Clearing first keeps rows from an earlier load from piling up. Item n of the 1-based
            ' collection fills grid row n-1, with its elements 0 and 1 going to cells 0 and 1.
            dgvList.Rows.Clear()
            For intLoop = 1 To frmMain.colFcusList.Count
                dgvList.Rows.Add()
                dgvList.Rows(intLoop - 1).Cells(0).Value = frmMain.colFcusList(intLoop)(0)
                dgvList.Rows(intLoop - 1).Cells(1).Value = frmMain.colFcusList(intLoop)(1)
            Next intLoop

        Catch ex As Exception
            SystemError(strC & "." & strM, ex)
        End Try
    End Sub

    Private Sub btnIns_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIns.Click
        Dim strC, strM As String
        With New StackTrace(False)
            strC = .GetFrame(0).GetMethod.ReflectedType.FullName
            strM = .GetFrame(0).GetMethod.Name
        End With
        Try
            ' Insert at the current index puts a blank row above the selected one. If no row is
            ' current, CurrentRow is Nothing and the resulting exception goes to SystemError.
            If dgvList.CurrentRow.Index >= 0 And dgvList.CurrentRow.Index <= dgvList.Rows.Count - 1 Then
                dgvList.Rows.Insert(dgvList.CurrentRow.Index)
            End If
        Catch ex As Exception
            SystemError(strC & "." & strM, ex)
        End Try
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim strC, strM As String
        With New StackTrace(False)
            strC = .GetFrame(0).GetMethod.ReflectedType.FullName
            strM = .GetFrame(0).GetMethod.Name
        End With
        Try
            ' The bound excludes the last row, so it cannot be removed here. When the grid shows a
            ' new-row placeholder, that row is the last one.
            If dgvList.CurrentRow.Index >= 0 And dgvList.CurrentRow.Index < dgvList.Rows.Count - 1 Then
                dgvList.Rows.RemoveAt(dgvList.CurrentRow.Index)
            End If
        Catch ex As Exception
            SystemError(strC & "." & strM, ex)
        End Try
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim strC, strM As String
        With New StackTrace(False)
            strC = .GetFrame(0).GetMethod.ReflectedType.FullName
            strM = .GetFrame(0).GetMethod.Name
        End With
        Dim sw As StreamWriter
        Dim rdm As Random
        Dim intLoop As Integer
        Dim strW As String
        Try
            '***セーブ
            sw = Nothing
            Try
                sw = New StreamWriter(AppPath & "Dat\Fcus.lst", False)
                ' Running intLoop from 1 to Count-1 and indexing with intLoop-1 covers rows 0 to
                ' Count-2, leaving out the last row.
                For intLoop = 1 To dgvList.Rows.Count - 1
                    ' Nothing cells become "" so the string comparisons below work, and the
                    ' normalised values stay in the grid.
                    If dgvList.Rows(intLoop - 1).Cells(0).Value Is Nothing Then
                        dgvList.Rows(intLoop - 1).Cells(0).Value = ""
                    End If
                    If dgvList.Rows(intLoop - 1).Cells(1).Value Is Nothing Then
                        dgvList.Rows(intLoop - 1).Cells(1).Value = ""
                    End If
                    ' When only one column is filled it is copied to the other, so a row ("",
                    ' "abc") is saved as ("abc", "abc"). Rows empty in both columns stay empty and
                    ' are skipped by the check below.
                    If dgvList.Rows(intLoop - 1).Cells(0).Value = "" AndAlso dgvList.Rows(intLoop - 1).Cells(1).Value <> "" Then
                        dgvList.Rows(intLoop - 1).Cells(0).Value = dgvList.Rows(intLoop - 1).Cells(1).Value
                    End If
                    If dgvList.Rows(intLoop - 1).Cells(1).Value = "" AndAlso dgvList.Rows(intLoop - 1).Cells(0).Value <> "" Then
                        dgvList.Rows(intLoop - 1).Cells(1).Value = dgvList.Rows(intLoop - 1).Cells(0).Value
                    End If
                    If dgvList.Rows(intLoop - 1).Cells(0).Value <> "" Then
                        ' The generator is reseeded from TickCount for each row, so rows handled
                        ' within the same tick get the same number. Next(10, 99) yields 10 to 98,
                        ' joined to the second column by frmMain.strPSep.
                        rdm = New Random(System.Environment.TickCount)
                        strW = dgvList.Rows(intLoop - 1).Cells(1).Value
                        strW = rdm.Next(10, 99) & frmMain.strPSep & strW
                        ' Each written line is the plain first column, a tab, the encrypted
                        ' prefixed second column, a tab, and the encrypted
                        ' clsEnv.Fields.VersionDate2. Opening with append False replaces the old
                        ' file.
                        sw.WriteLine(dgvList.Rows(intLoop - 1).Cells(0).Value & vbTab & clsCriptDes3.CryptDesStrs(strW, True, "YOUR_CRYPT_KEY") & vbTab & clsCriptDes3.CryptDesStrs(clsEnv.Fields.VersionDate2, True, "YOUR_CRYPT_KEY"))
                    End If
                Next intLoop
                sw.Close()
                ' Clearing the reference after Close stops the Finally from closing it again. If
                ' the loop fails, the Finally closes the writer and Throw hands the exception to
                ' the outer Catch.
                sw = Nothing
                ' An exception while writing skips this message and goes on to SystemError.
                MessageBox.Show("保存しました。　　　　　　" & vbCrLf & "(It was completed)", ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
                Throw
            Finally
                If sw Is Nothing = False Then
                    sw.Close()
                End If
            End Try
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
    ''' The empty Catch discards any failure while logging or showing the message, so reporting an
    ''' error does not itself raise out of a handler.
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
