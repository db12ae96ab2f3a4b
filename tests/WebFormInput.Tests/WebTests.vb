''' <summary>
''' The web form jobs, on pages that the stand-ins for Internet Explorer show: each HTML file named
''' in IE_PAGES is one IE window.
''' </summary>
Public Class WebTests
    Implements IDisposable

    ''' <summary>
    ''' Form f1 holds one control of each kind with a preset value, and its iframe loads frame.html
    ''' with form f2. The tests' Replace calls and assertions use the literal texts "alice",
    ''' "secret", "hello", " checked&gt;" and the selected option, so a change here must be made
    ''' there too.
    ''' </summary>
    Private Const PAGE As String = "<html><head><title>Sign up</title></head><body><form name=""f1"">" &
        "<input type=""text"" name=""user"" value=""alice"" autofocus><input type=""password"" id=""pw"" value=""secret"">" &
        "<textarea name=""note"">hello</textarea>" &
        "<select name=""color""><option value=""r"">Red</option><option value=""g"" selected>Green</option></select>" &
        "<input type=""checkbox"" name=""agree"" value=""y"" checked>" &
        "<input type=""radio"" name=""size"" value=""s""><input type=""radio"" name=""size"" value=""l"" checked>" &
        "<input type=""hidden"" name=""h"" value=""x""><input type=""submit"" value=""Go""></form>" &
        "<iframe src=""frame.html""></iframe></body></html>"

    ''' <summary>
    ''' The name is fixed, so every test uses the same frame file, and the constructor rewrites it
    ''' so that each test starts with "Paris".
    ''' </summary>
    Private ReadOnly framePath As String = Path.Combine(Ui.AppPath, "frame.html")

    ''' <summary>A page of its own for each test: IE keeps a window's title while it shows the page.</summary>
    Private ReadOnly pagePath As String = Path.Combine(Ui.AppPath, Guid.NewGuid().ToString("N") & ".html")

    ''' <summary>
    ''' The Ansi entry point is given a byte array as lParam, so the window text comes back as raw
    ''' bytes that IeTitle decodes itself.
    ''' </summary>
    Private Declare Function SendMessage Lib "user32.dll" Alias "SendMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Byte()) As Integer

    ''' <summary>The title of the first IE window (WM_GETTEXT).</summary>
    Private Shared Function IeTitle() As String
        Dim byt(1023) As Byte
        ' The returned count says how many bytes were copied, and only those are decoded, so the
        ' unused zero bytes of the 1024-byte buffer stay out of the string.
        Dim n As Integer = SendMessage(&H1000, &HD, byt.Length, byt)
        Return Text.Encoding.GetEncoding("SHIFT-JIS").GetString(byt, 0, n)
    End Function

    Private Function PageValue() As String
        ' The user field's value is read straight from the file, which is where the program writes
        ' what it fills in. If the pattern finds nothing, the group value is the empty string.
        Return Text.RegularExpressions.Regex.Match(File.ReadAllText(pagePath), "name=""user"" value=""([^""]*)""").Groups(1).Value
    End Function

    ''' <summary>The page with another user name, as if the user had typed it.</summary>
    Private Sub ChangePage(ByVal user As String)
        ' Only the user field holds "alice", so this changes that one value and leaves the rest of
        ' the page as PAGE has it.
        File.WriteAllText(pagePath, PAGE.Replace("alice", user))
    End Sub

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets its own page file and a fresh
    ''' frame file.
    ''' </summary>
    Public Sub New()
        Ui.Reset()
        File.WriteAllText(pagePath, PAGE)
        File.WriteAllText(framePath, "<html><body><form id=""f2""><input name=""city"" value=""Paris""></form></body></html>")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(pagePath)
    End Sub

    ''' <summary>Shows the page in IE, saves its form and waits for the menus to list it.</summary>
    Private Function SaveForm(ByVal u As Ui) As frmMain
        Dim m As frmMain = u.Main()
        ' Naming the page in IE_PAGES is what makes it visible as an IE window, and the save click
        ' comes after it.
        Environment.SetEnvironmentVariable("IE_PAGES", pagePath)
        u.Post(Sub() m.mnuWebFormSave.PerformClick())
        ' The first menu item reads "1:" followed by the page title once the saved form is listed.
        u.WaitFor("the saved form in the menus", Function() m.mnuAuto.Items(0).Text = "1:Sign up")
        Return m
    End Function

    <Fact>
    Public Sub SaveWebFormWritesDataFileAndSiteList()
        Ui.Run(Sub(u) SaveForm(u))
        ' Site.lst must hold exactly one line, and its first tab field names the data file under
        ' Dat.
        Dim dat As String = File.ReadAllLines(Ui.AppPath & "Dat/Site.lst").Single().Split(vbTab)(0)
        Dim lines() As String = File.ReadAllLines(Ui.AppPath & "Dat/" & dat)
        Assert.Equal(8, lines.Length)
        ' Field 1 holds the page URL, so it is skipped. Fields 0 and 2 to 5 are the title, form,
        ' tag, type and name, and for this row the form is f2, from the iframe.
        Assert.Equal({"Sign up", "f2", "input", "text", "city"}, lines(7).Split(vbTab).Where(Function(x, i) i = 0 Or (i >= 2 And i <= 5)))
        ' The password row is kept, as the next assertion shows, but the value "secret" appears
        ' nowhere in the file.
        Assert.DoesNotContain("secret", String.Concat(lines))
        Assert.StartsWith("Sign up" & vbTab & New Uri(pagePath).AbsoluteUri & vbTab & "f1" & vbTab & "input" & vbTab & "password" & vbTab & "pw" & vbTab, lines(1))
    End Sub

    <Fact>
    Public Sub InputWebManualPutsSavedValuesBack()
        Ui.Run(Sub(u)
                   Dim m As frmMain = SaveForm(u)
                   ' Every saved value is changed, the selected option loses its mark, and
                   ' removing " checked>" unchecks both the checkbox and the radio "l", so the
                   ' fill has to restore each one.
                   File.WriteAllText(pagePath, PAGE.Replace("alice", "bob").Replace("secret", "x").Replace("hello", "bye") _
                       .Replace("<option value=""g"" selected>", "<option value=""g"">").Replace(" checked>", ">"))
                   File.WriteAllText(framePath, File.ReadAllText(framePath).Replace("Paris", "Rome"))
                   u.Post(Sub() m.mnuWebFormInput.PerformClick())
                   ' The frame is watched because it is rewritten back to "Paris"; the page's
                   ' values are asserted once Run returns.
                   u.WaitFor("the filled frame", Function() File.ReadAllText(framePath).Contains("Paris"))
               End Sub)
        Dim html As String = File.ReadAllText(pagePath)
        Assert.Contains("value=""alice""", html)
        Assert.Contains("value=""secret""", html)
        Assert.Contains(">hello</textarea>", html)
        Assert.Contains("<option value=""g"" selected", html)
        Assert.Contains("value=""y"" checked", html)
        Assert.Contains("value=""l"" checked", html)
        Assert.DoesNotContain("value=""s"" checked", html)
    End Sub

    <Fact>
    Public Sub SaveWebFormWithoutPageWarns()
        Ui.Run(Sub(u)
                   Dim m As frmMain = u.Main()
                   ' No page is named in this test, so there is no form to save; the warning must
                   ' be answered before Run ends, and no site list may be written.
                   u.Post(Sub() m.mnuWebFormSave.PerformClick())
                   u.Answer("There are not form data", "OK")
               End Sub)
        Assert.False(File.Exists(Ui.AppPath & "Dat/Site.lst"))
    End Sub

    <Fact>
    Public Sub InputWebAutoFillsCheckedFormOnceAndMarksTitle()
        Ui.WriteSavedForm("20260101000001", "A", New Uri(pagePath).AbsoluteUri, "carol")
        ' With a 200 ms main loop, the 600 ms sleep below covers about three loops. The page must
        ' stay "alice" through them because the saved form is not checked yet.
        clsEnv.Fields.MainLoopTimer = 200
        Ui.Run(Sub(u)
                   Dim m As frmMain = u.Main()
                   Environment.SetEnvironmentVariable("IE_PAGES", pagePath)
                   Threading.Thread.Sleep(600)
                   Assert.Equal("alice", PageValue())
                   u.ClickItem(m.mnuAuto, 0)
                   u.WaitFor("the check", Function() CType(m.mnuAuto.Items(0), ToolStripMenuItem).Checked)
                   ' Checking the item stores "1" in field 18 of the saved form, and unchecking it
                   ' leaves the empty string there, as the last assertion shows.
                   Assert.Equal("1", Ui.SavedFields("20260101000001")(18))
                   u.WaitFor("the filled page", Function() PageValue() = "carol")
                   u.WaitFor("the title mark", Function() IeTitle().EndsWith(clsMain.IeAddTitle))
                   ChangePage("dave")
                   ' About five loops pass after the page changes to "dave", and it must stay
                   ' "dave", so a checked form is filled once rather than on every loop.
                   Threading.Thread.Sleep(1000)
                   Assert.Equal("dave", PageValue())
                   u.ClickItem(m.mnuAuto, 0)
                   u.WaitFor("no check", Function() Not CType(m.mnuAuto.Items(0), ToolStripMenuItem).Checked)
               End Sub)
        Assert.Equal("", Ui.SavedFields("20260101000001")(18))
    End Sub

    <Fact>
    Public Sub InputFocusTextAsksOneTimePasswordOnce()
        ' This saved form's URL does not match the page, so it gives nothing to fill here.
        Ui.WriteSavedForm("20260101000001", "A", "file:///elsewhere/x.html", "carol")
        ' One focus text titled "hi"; its text, which ends in "Hello there", and the version field
        ' are stored encrypted with Ui.KEY.
        File.WriteAllText(Ui.AppPath & "Dat/Fcus.lst", "hi" & vbTab & clsCriptDes3.CryptDesStrs("10" & Chr(2) & Chr(3) & "Hello there", True, Ui.KEY) & vbTab &
                          clsCriptDes3.CryptDesStrs(clsEnv.Fields.VersionDate2, True, Ui.KEY) & vbCrLf)
        Ui.Run(Sub(u)
                   Dim m As frmMain = u.Main()
                   u.Post(Sub() m.mnuPswLockOne.PerformClick())
                   ' Turning the one-time lock on asks for the password twice.
                   u.Password("pw", "pw")
                   u.WaitFor("the lock", Function() m.mnuPswLockOne.Checked)
                   Environment.SetEnvironmentVariable("IE_PAGES", pagePath)
                   u.WaitFor("the focus texts", Function() m.mnuFocused.Items(0).Text = "1:hi")
                   u.ClickItem(m.mnuFocused, 0)
                   ' The first use of the focus text asks for the password once.
                   u.Password("pw")
                   u.WaitFor("the focus text", Function() PageValue() = "Hello there")
                   ChangePage("bob")
                   ' The second use gets no Password answer, so it must fill without asking again.
                   u.ClickItem(m.mnuFocused, 0)
                   u.WaitFor("the focus text again", Function() PageValue() = "Hello there")
                   ' A textarea with the focus takes the text too.
                   File.WriteAllText(pagePath, PAGE.Replace(" autofocus", "").Replace("<textarea name=""note"">", "<textarea name=""note"" autofocus>"))
                   u.ClickItem(m.mnuFocused, 0)
                   u.WaitFor("the focus text in the textarea", Function() File.ReadAllText(pagePath).Contains(">Hello there</textarea>"))
               End Sub)
    End Sub

    <Fact>
    Public Sub TwoMatchingFormsAskWhichOneToFill()
        Dim url As String = New Uri(pagePath).AbsoluteUri
        ' Both saved forms match the same URL, so the fill has to ask which one to use.
        Ui.WriteSavedForm("20260101000001", "First", url, "carol")
        Ui.WriteSavedForm("20260102030405", "Second", url, "dave")
        Ui.Run(Sub(u)
                   Dim m As frmMain = u.Main()
                   Environment.SetEnvironmentVariable("IE_PAGES", pagePath)
                   u.Post(Sub() m.mnuWebFormInput.PerformClick())
                   Dim f As frmSelect = u.Dialog(Of frmSelect)()
                   ' Row 1 is the second form, and its second cell shows that form's key split by
                   ' slashes and colons.
                   u.WaitFor("the list", Function() CStr(f.dgvList.Rows(1).Cells(1).Value) = "2026/01/02 03:04:05")
                   u.Post(Sub()
                              ' Row 1 is selected and confirmed, so the page must get that form's
                              ' "dave" rather than "carol".
                              f.dgvList.CurrentCell = f.dgvList.Rows(1).Cells(0)
                              f.btnSelect.PerformClick()
                          End Sub)
                   u.WaitFor("the filled page", Function() PageValue() = "dave")
               End Sub)
    End Sub

    <Fact>
    Public Sub RefusedPasswordWritesNothing()
        Ui.WriteSavedForm("20260101000001", "A", New Uri(pagePath).AbsoluteUri, "carol")
        ' The stored password is set encrypted, so the "wrong" entry below is refused.
        clsEnv.Fields.Password = clsCriptDes3.CryptDesStrs("**********pw", True, "20050530")
        Ui.Run(Sub(u)
                   Dim m As frmMain = u.Main()
                   Environment.SetEnvironmentVariable("IE_PAGES", pagePath)
                   u.Post(Sub() m.mnuWebFormInput.PerformClick())
                   u.Password("wrong")
                   u.Answer("Password error", "OK")
                   Dim p As frmPasswd = u.Dialog(Of frmPasswd)()
                   ' After the error is acknowledged the dialog stays open and is closed without a
                   ' password.
                   u.Post(Sub() p.Close())
                   u.Closed(p)
                   ' The title mark shows that the round has finished, so the assertion below sees
                   ' its final result: "alice", with nothing written.
                   u.WaitFor("the end of the round", Function() IeTitle().EndsWith(clsMain.IeAddTitle))
               End Sub)
        Assert.Equal("alice", PageValue())
    End Sub

End Class
