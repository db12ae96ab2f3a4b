''' <summary>
''' The tray-menu jobs on saved forms and focus texts, and the password lock that guards them.
''' </summary>
Public Class MenuTests

    ''' <summary>
    ''' Written only into the saved forms' url field; no page is opened from it.
    ''' </summary>
    Private Const URL As String = "file:///tmp/site/page.html"

    ''' <summary>
    ''' xunit builds a new instance for each test, so every test starts from removed Env and Dat
    ''' folders and cleared Shared settings.
    ''' </summary>
    Public Sub New()
        Ui.Reset()
    End Sub

    ''' <summary>
    ''' The program numbers its menu items, so the expected texts look like "1:A".
    ''' </summary>
    Private Shared Function MenuTexts(ByVal menu As ContextMenuStrip) As String()
        Return menu.Items.Cast(Of ToolStripItem).Select(Function(i) i.Text).ToArray()
    End Function

    <Fact>
    Public Sub EditFocusTextInsertDeleteSaveFillsInputFocusText()
        Ui.Run(Sub(u)
                   Dim m As frmMain = u.Main()
                   u.Post(Sub() m.mnuEditFocused.PerformClick())
                   Dim f As frmFocused = u.Dialog(Of frmFocused)()
                   ' A list file that another program holds open: the user is told, and saves again.
                   Using lock As New FileStream(Ui.AppPath & "Dat/Fcus.lst", FileMode.Create, FileAccess.Write, FileShare.None)
                       u.Post(Sub()
                                  f.dgvList.Rows.Add("a", "text a")
                                  f.dgvList.Rows.Add("b", "text b")
                                  f.dgvList.Rows.Add("", "text c")
                                  f.dgvList.CurrentCell = f.dgvList.Rows(1).Cells(0)
                                  f.btnDelete.PerformClick()
                                  f.dgvList.CurrentCell = f.dgvList.Rows(0).Cells(0)
                                  f.btnIns.PerformClick()
                                  f.btnSave.PerformClick()
                              End Sub)
                       u.Answer("System Error", "OK")
                   End Using
                   ' The lock is gone once the Using block ends, so this second save must succeed.
                   u.Post(Sub() f.btnSave.PerformClick())
                   u.Answer("It was completed", "OK")
                   u.Post(Sub() f.Close())
                   u.WaitFor("Input FocusText", Function() MenuTexts(m.mnuFocused).SequenceEqual({"1:a", "2:text c"}))
               End Sub)
        ' Read after Run has ended the program: the inserted blank row must not have become a
        ' third line.
        Assert.Equal(2, File.ReadAllLines(Ui.AppPath & "Dat/Fcus.lst").Length)
    End Sub

    ''' <summary>Drags row from to row dest with the left button, as the mouse does.</summary>
    Private Shared Sub Drag(ByVal list As ListBox, ByVal from As Integer, ByVal dest As Integer)
        ' OnMouseDown, OnMouseMove and OnMouseUp are protected members of Control, so reflection
        ' calls them. Each point lies 2 pixels inside the row's rectangle, so it falls on that
        ' row.
        For Each ev As String() In {New String() {"OnMouseDown", CStr(from)}, New String() {"OnMouseMove", CStr(dest)}, New String() {"OnMouseUp", CStr(dest)}}
            Dim r As Rectangle = list.GetItemRectangle(CInt(ev(1)))
            GetType(Control).GetMethod(ev(0), Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic) _
                .Invoke(list, {New MouseEventArgs(MouseButtons.Left, 1, r.X + 2, r.Y + 2, 0)})
        Next
    End Sub

    <Fact>
    Public Sub OrderSavedDataUpDownDragSave()
        Ui.WriteSavedForm("20260101000001", "A", URL, "a")
        Ui.WriteSavedForm("20260101000002", "B", URL, "b")
        Ui.WriteSavedForm("20260101000003", "C", URL, "c")
        Ui.Run(Sub(u)
                   Dim m As frmMain = u.Main()
                   ' Starting from A, B, C with A selected: Down gives B, A, C. Selecting C and
                   ' pressing Up gives B, C, A. Dragging row 0 to row 2 then gives C, A, B, which
                   ' both the menu and Site.lst must show.
                   u.Post(Sub() m.mnuOrderTitle.PerformClick())
                   Dim f As frmOrder = u.Dialog(Of frmOrder)()
                   ' A site list that another program holds open: the user is told, the dialog stays, and
                   ' SAVE again saves.
                   Using lock As New FileStream(Ui.AppPath & "Dat/Site.lst", FileMode.Open, FileAccess.Read, FileShare.None)
                       u.Post(Sub()
                                  f.btnDown.PerformClick()
                                  f.lstOrder1.SelectedIndex = 2
                                  f.btnUp.PerformClick()
                                  Drag(f.lstOrder1, 0, 2)
                                  f.btnSave.PerformClick()
                              End Sub)
                       u.Answer("System Error", "OK")
                   End Using
                   ' A failed save must leave the order dialog open for another try.
                   Assert.True(f.Visible)
                   u.Post(Sub() f.btnSave.PerformClick())
                   u.Closed(f)
                   u.WaitFor("the new order", Function() MenuTexts(m.mnuEdit).SequenceEqual({"1:C", "2:A", "3:B"}))
               End Sub)
        ' The first tab-separated field of each Site.lst line is the stamp, so the stamps must now
        ' follow the new order.
        Assert.Equal({"20260101000003", "20260101000001", "20260101000002"}, File.ReadAllLines(Ui.AppPath & "Dat/Site.lst").Select(Function(l) l.Split(vbTab)(0)))
    End Sub

    <Fact>
    Public Sub DeleteSavedDataNoKeepsYesDeletes()
        Ui.WriteSavedForm("20260101000001", "A", URL, "a")
        Ui.WriteSavedForm("20260101000002", "B", URL, "b")
        Ui.Run(Sub(u)
                   Dim m As frmMain = u.Main()
                   ' ClickItem raises the menu's ItemClicked, which item 0 of the delete menu
                   ' needs here. Answering No must leave the data file in place.
                   u.ClickItem(m.mnuDelete, 0)
                   u.Answer("Do you delete it?", "No")
                   Assert.True(File.Exists(Ui.AppPath & "Dat/20260101000001"))
                   u.ClickItem(m.mnuDelete, 0)
                   u.Answer("Do you delete it?", "Yes")
                   ' After Yes, the menu is rebuilt from what remains, so B becomes item 1.
                   u.WaitFor("the menus", Function() MenuTexts(m.mnuDelete).SequenceEqual({"1:B"}))
               End Sub)
        Assert.False(File.Exists(Ui.AppPath & "Dat/20260101000001"))
        ' Single requires exactly one line left in Site.lst, the one for B.
        Assert.StartsWith("20260101000002" & vbTab, File.ReadAllLines(Ui.AppPath & "Dat/Site.lst").Single())
    End Sub

    <Fact>
    Public Sub RenameSavedDataWritesTheNewName()
        Ui.WriteSavedForm("20260101000001", "A", URL, "a")
        Ui.Run(Sub(u)
                   Dim m As frmMain = u.Main()
                   u.ClickItem(m.mnuRename, 0)
                   Dim f As frmRename = u.Dialog(Of frmRename)()
                   ' The dialog fills the box with the current name, so the script waits until it
                   ' has before typing the new one.
                   u.WaitFor("the name", Function() f.txtTitle.Text = "A")
                   u.Post(Sub()
                              f.txtTitle.Text = "My form"
                              f.btnOK.PerformClick()
                          End Sub)
                   u.WaitFor("the menus", Function() MenuTexts(m.mnuRename).SequenceEqual({"1:My form"}))
               End Sub)
        ' Field 10 holds the name, the same slot that WriteSavedForm fills.
        Assert.Equal("My form", Ui.SavedFields("20260101000001")(10))
    End Sub

    <Fact>
    Public Sub EditSavedDataSaveWritesTheGrid()
        Ui.WriteSavedForm("20260101000001", "A", URL, "a")
        Ui.Run(Sub(u)
                   Dim m As frmMain = u.Main()
                   u.ClickItem(m.mnuEdit, 0)
                   Dim f As frmEditData = u.Dialog(Of frmEditData)()
                   ' Field 6 stores "10", Chr(2), Chr(3) and the value, encrypted; the grid cell
                   ' must show only the decrypted value, "a".
                   u.WaitFor("the grid", Function() CStr(f.dgvList.Rows(0).Cells(6).Value) = "a")
                   u.Post(Sub()
                              f.dgvList.Rows(0).Cells(6).Value = "carol"
                              f.btnSave.PerformClick()
                          End Sub)
                   u.Closed(f)
               End Sub)
        Dim fields() As String = Ui.SavedFields("20260101000001")
        ' Only the part after the Chr(2) Chr(3) separator is checked. Field 0 must still hold the
        ' form's title from WriteSavedForm.
        Assert.EndsWith(Chr(2) & Chr(3) & "carol", clsCriptDes3.CryptDesStrs(fields(6), False, Ui.KEY))
        Assert.Equal("Sign up", fields(0))
    End Sub

    <Fact>
    Public Sub PasswordLockMismatchWrongPasswordDisable()
        Ui.WriteSavedForm("20260101000001", "A", URL, "a")
        Ui.Run(Sub(u)
                   Dim m As frmMain = u.Main()
                   ' Enable All Time: a confirmation that differs is refused, then the password is set.
                   u.Post(Sub() m.mnuPswLockEna.PerformClick())
                   ' The two boxes differ only in the case of one letter, and that must already
                   ' count as a mismatch.
                   u.Password("secret", "secreT")
                   u.Answer("different from password", "OK")
                   u.Password("secret", "secret")
                   u.WaitFor("the lock", Function() m.mnuPswLockEna.Checked And Not m.mnuPswLockDis.Checked)
                   ' NONPASS is the value that stands for no password, so a set password must
                   ' differ from it.
                   Assert.NotEqual(clsEnv.NONPASS, clsEnv.Fields.Password)
                   Assert.False(clsEnv.Fields.PasswdOne)

                   ' A wrong password is refused and the guarded job does not run.
                   u.ClickItem(m.mnuDelete, 0)
                   u.Password("wrong")
                   u.Answer("Password error", "OK")
                   Dim p As frmPasswd = u.Dialog(Of frmPasswd)()
                   u.Post(Sub() p.Close())
                   u.Closed(p)
                   ' The pause gives a delete that did run time to remove the file before the
                   ' checks; afterwards no modal window may remain.
                   Threading.Thread.Sleep(500)
                   Assert.True(File.Exists(Ui.AppPath & "Dat/20260101000001"))
                   Assert.False(Application.OpenForms.Cast(Of Form).Any(Function(x) x.Visible And x.Modal))

                   ' The right one lets it run.
                   u.Post(Sub() m.mnuEditFocused.PerformClick())
                   u.Password("secret")
                   Dim f As frmFocused = u.Dialog(Of frmFocused)()
                   u.Post(Sub() f.Close())
                   u.Closed(f)

                   ' Disable asks for the password and clears it.
                   u.Post(Sub() m.mnuPswLockDis.PerformClick())
                   u.Password("secret")
                   u.WaitFor("no lock", Function() m.mnuPswLockDis.Checked And Not m.mnuPswLockEna.Checked)
               End Sub)
        ' Disabling writes NONPASS back into the saved settings.
        Assert.Contains("<Password>" & clsEnv.NONPASS & "</Password>", File.ReadAllText(Ui.AppPath & "Env/Env.xml"))
    End Sub

End Class
