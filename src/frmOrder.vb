''' <summary>
''' Lets the user reorder the sites held in frmMain.colSiteList and saves that order. Two list boxes
''' are kept in step row by row: lstOrder1 shows a numbered label and lstOrder2 holds the value that
''' gets written out. The up and down buttons and left-button dragging in lstOrder1 all go through
''' SetDspOrder, which moves the row in both lists and renumbers the labels. Load clears
''' frmMain.blnOrderOK, and only a completed save sets it to True. Errors are passed to SystemError,
''' which logs them and shows a message box.
''' </summary>
Public Class frmOrder

    ''' <summary>
    ''' Row pressed with the left button in lstOrder1; -1 means no drag is in progress. During a
    ''' drag it follows the moved row.
    ''' </summary>
    Private DragIndex As Integer = -1
    Private DropIndex As Integer = -1

    'Form Load
    Private Sub frmOrder_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim stCrtMdlName As String
        Dim stCrtFncName As String

        '(Stack Information)
        Dim cStackTrace As New System.Diagnostics.StackTrace(False)
        ' Frame 0 is this method, so the type and method names go into any error report.
        stCrtMdlName = cStackTrace.GetFrame(0).GetMethod.ReflectedType.FullName
        stCrtFncName = cStackTrace.GetFrame(0).GetMethod.Name

        Try

            ' Starts False so that closing the form without saving leaves it False for frmMain.
            frmMain.blnOrderOK = False

            Me.Text = "Please set the display order of data name for " & clsMain.ProgTitle

            lstOrder1.Items.Clear()
            lstOrder2.Items.Clear()

            If frmMain.colSiteList.Count > 0 Then
                For intLoop As Integer = 1 To frmMain.colSiteList.Count
                    ' colSiteList is indexed from 1, and row n gets the label "n:" plus element
                    ' (1)(10). lstOrder2 gets element (1)(19) at the same row, so both lists share
                    ' indices.
                    lstOrder1.Items.Add("" & intLoop & ":" & frmMain.colSiteList(intLoop)(1)(10))

                    lstOrder2.Items.Add(frmMain.colSiteList(intLoop)(1)(19))
                Next
                ' Selecting row 0 also selects row 0 of lstOrder2 through the SelectedIndexChanged
                ' handlers.
                lstOrder1.SelectedIndex = 0
            End If


        Catch ex As Exception
            SystemError(stCrtMdlName & "." & stCrtFncName, ex)
        End Try
    End Sub

    'SAVE Click
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click

        Dim stCrtMdlName As String
        Dim stCrtFncName As String

        '(Stack Information)
        Dim cStackTrace As New System.Diagnostics.StackTrace(False)
        stCrtMdlName = cStackTrace.GetFrame(0).GetMethod.ReflectedType.FullName
        stCrtFncName = cStackTrace.GetFrame(0).GetMethod.Name

        Try

            Dim stWriter As IO.StreamWriter = Nothing
            Try
                ' Append is False, so the file is overwritten with the current order.
                stWriter = New IO.StreamWriter(clsMain.AppPath & "Dat\Site.lst", False)
                For intIdx As Integer = 1 To lstOrder2.Items.Count
                    ' Each line is the lstOrder2 text in its displayed order, a tab, then the same
                    ' CryptDesStrs result of VersionDate2 for every row.
                    stWriter.WriteLine("" & _
                        lstOrder2.Items(intIdx - 1).ToString() & vbTab & _
                        clsCriptDes3.CryptDesStrs(clsEnv.Fields.VersionDate2, True, "YOUR_CRYPT_KEY"))
                Next
            Catch ex As Exception
                ' Rethrown after Finally closes the writer, so the outer Catch reports it, the
                ' flag stays False and the form stays open.
                Throw
            Finally
                If stWriter IsNot Nothing Then
                    stWriter.Close()
                End If
            End Try

            frmMain.blnOrderOK = True
            Me.Close()

        Catch ex As Exception
            SystemError(stCrtMdlName & "." & stCrtFncName, ex)
        End Try
    End Sub

    'ListBox SelectedIndexChanged
    Private Sub lstOrder1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstOrder1.SelectedIndexChanged
        ' Mirrors the selection. The two handlers do not loop, because setting an unchanged
        ' SelectedIndex raises no further event.
        lstOrder2.SelectedIndex = lstOrder1.SelectedIndex
    End Sub

    'ListBox SelectedIndexChanged
    Private Sub lstOrder2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstOrder2.SelectedIndexChanged
        lstOrder1.SelectedIndex = lstOrder2.SelectedIndex
    End Sub

    'btnup Click
    Private Sub btnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUp.Click

        Dim stCrtMdlName As String
        Dim stCrtFncName As String

        '(Stack Information)
        Dim cStackTrace As New System.Diagnostics.StackTrace(False)
        stCrtMdlName = cStackTrace.GetFrame(0).GetMethod.ReflectedType.FullName
        stCrtFncName = cStackTrace.GetFrame(0).GetMethod.Name

        Try
            ' Row 0 cannot move up, and -1 (no selection) is excluded.
            If lstOrder1.SelectedIndex >= 1 And lstOrder1.SelectedIndex <= lstOrder1.Items.Count - 1 Then
                SetDspOrder(lstOrder1.SelectedIndex, lstOrder1.SelectedIndex - 1)
            End If

        Catch ex As Exception
            SystemError(stCrtMdlName & "." & stCrtFncName, ex)
        End Try
    End Sub

    'btnDown Click
    Private Sub btnDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDown.Click

        Dim stCrtMdlName As String
        Dim stCrtFncName As String

        '(Stack Information)
        Dim cStackTrace As New System.Diagnostics.StackTrace(False)
        stCrtMdlName = cStackTrace.GetFrame(0).GetMethod.ReflectedType.FullName
        stCrtFncName = cStackTrace.GetFrame(0).GetMethod.Name

        Try
            ' The last row cannot move down.
            If lstOrder1.SelectedIndex >= 0 And lstOrder1.SelectedIndex <= lstOrder1.Items.Count - 2 Then
                SetDspOrder(lstOrder1.SelectedIndex, lstOrder1.SelectedIndex + 1)
            End If

        Catch ex As Exception
            SystemError(stCrtMdlName & "." & stCrtFncName, ex)
        End Try
    End Sub


    'MouseDown
    Private Sub lstOrder_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstOrder1.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' IndexFromPoint gives -1 when the press is not on a row, which disables dragging.
            DragIndex = lstOrder1.IndexFromPoint(New Point(e.X, e.Y))
        Else
            DragIndex = -1
        End If
        DropIndex = -1
    End Sub

    'MouseUp
    Private Sub lstOrder_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstOrder1.MouseUp
        DragIndex = -1
        DropIndex = -1
    End Sub

    'MouseMove
    Private Sub lstOrder_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstOrder1.MouseMove
        ' Only moves while the left button is held after pressing on a row.
        If e.Button = Windows.Forms.MouseButtons.Left And DragIndex >= 0 Then
            DropIndex = lstOrder1.IndexFromPoint(New Point(e.X, e.Y))

            If DragIndex >= 0 And DropIndex >= 0 And DragIndex <> DropIndex Then
                SetDspOrder(DragIndex, DropIndex)
                ' Each step moves the row one place under the pointer. For example, dragging from
                ' row 1 down to row 3 moves it 1→2, then 2→3.
                DragIndex = DropIndex
            End If
        End If
    End Sub

    'Idx1 → Idx2
    Private Sub SetDspOrder(ByVal idx1 As Integer, ByVal idx2 As Integer)
        ' Moves row idx1 to position idx2 in both lists. A copy is inserted first and the original
        ' is removed afterwards.
        If idx1 >= 0 And idx2 >= 0 And idx1 <> idx2 Then

            If idx1 < idx2 Then
                ' Moving down: with A B C D E, idx1=1 and idx2=3, inserting B at 4 gives A B C D B
                ' E. Removing index 1 then gives A C D B E, with B at 3.
                lstOrder1.Items.Insert(idx2 + 1, lstOrder1.Items(idx1).ToString())
                lstOrder2.Items.Insert(idx2 + 1, lstOrder2.Items(idx1).ToString())
                lstOrder1.SelectedIndex = idx2 + 1
                lstOrder2.SelectedIndex = idx2 + 1
                lstOrder1.Items.RemoveAt(idx1)
                lstOrder2.Items.RemoveAt(idx1)
            ElseIf idx1 > idx2 Then
                ' Moving up: inserting at idx2 shifts the original to idx1+1. For example, A B C D
                ' E with idx1=3 and idx2=1 becomes A D B C D E, then removing 4 gives A D B C E.
                lstOrder1.Items.Insert(idx2, lstOrder1.Items(idx1).ToString())
                lstOrder2.Items.Insert(idx2, lstOrder2.Items(idx1).ToString())
                lstOrder1.SelectedIndex = idx2
                lstOrder2.SelectedIndex = idx2
                lstOrder1.Items.RemoveAt(idx1 + 1)
                lstOrder2.Items.RemoveAt(idx1 + 1)
            End If

            Dim intp As Integer
            ' Rewrites the text before the first colon to the 1-based row number, so "4:X" now at
            ' row 2 becomes "2:X". Rows without a colon are left unchanged.
            For intIdx As Integer = 1 To lstOrder1.Items.Count
                intp = lstOrder1.Items(intIdx - 1).ToString.IndexOf(":")
                If intp >= 0 Then
                    If lstOrder1.Items(intIdx - 1).ToString.Substring(0, intp) <> "" & intIdx Then
                        lstOrder1.Items(intIdx - 1) = "" & intIdx & ":" & lstOrder1.Items(intIdx - 1).ToString.Substring(intp + 1)
                    End If
                End If
            Next

        End If
    End Sub

    'SystemError
    Private Sub SystemError(ByVal funcnm As String, ByVal ex As Exception)
        ' Default overload, which always shows the message box.
        SystemError(funcnm, ex, True)
    End Sub

    'SystemError
    Private Sub SystemError(ByVal funcnm As String, ByVal ex As Exception, ByVal dsp As Boolean)
        ' Any failure while logging or showing the message is swallowed, so error reporting never
        ' throws back into the event handler.
        Try
            WriteTraceLog(funcnm, ex)

            If dsp Then
                MessageBox.Show("<System Error>" & vbCrLf & funcnm & "  " & vbCrLf & vbCrLf & ex.Message, clsMain.ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

        Catch ex2 As Exception
        End Try
    End Sub

End Class
