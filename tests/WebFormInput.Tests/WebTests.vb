''' <summary>
''' The web form jobs, on pages that the stand-ins for Internet Explorer show: each HTML file named
''' in IE_PAGES is one IE window.
''' </summary>
Public Class WebTests

    Private Const PAGE As String = "<html><head><title>Sign up</title></head><body><form name=""f1"">" &
        "<input type=""text"" name=""user"" value=""alice"" autofocus><input type=""password"" id=""pw"" value=""secret"">" &
        "<textarea name=""note"">hello</textarea>" &
        "<select name=""color""><option value=""r"">Red</option><option value=""g"" selected>Green</option></select>" &
        "<input type=""checkbox"" name=""agree"" value=""y"" checked>" &
        "<input type=""radio"" name=""size"" value=""s""><input type=""radio"" name=""size"" value=""l"" checked>" &
        "<input type=""hidden"" name=""h"" value=""x""><input type=""submit"" value=""Go""></form></body></html>"

    Private ReadOnly pagePath As String = Path.Combine(Ui.AppPath, "page.html")

    Public Sub New()
        Ui.Reset()
        File.WriteAllText(pagePath, PAGE)
    End Sub

    ''' <summary>Shows the page in IE, saves its form and waits for the menus to list it.</summary>
    Private Function SaveForm(ByVal u As Ui) As frmMain
        Dim m As frmMain = u.Main()
        Environment.SetEnvironmentVariable("IE_PAGES", pagePath)
        u.Post(Sub() m.mnuWebFormSave.PerformClick())
        u.WaitFor("the saved form in the menus", Function() m.mnuAuto.Items(0).Text = "1:Sign up")
        Return m
    End Function

    <Fact>
    Public Sub SaveWebFormWritesDataFileAndSiteList()
        Ui.Run(Sub(u) SaveForm(u))
        Dim dat As String = File.ReadAllLines(Ui.AppPath & "Dat/Site.lst").Single().Split(vbTab)(0)
        Dim lines() As String = File.ReadAllLines(Ui.AppPath & "Dat/" & dat)
        Assert.Equal(7, lines.Length)
        Assert.DoesNotContain("secret", String.Concat(lines))
        Assert.StartsWith("Sign up" & vbTab & New Uri(pagePath).AbsoluteUri & vbTab & "f1" & vbTab & "input" & vbTab & "password" & vbTab & "pw" & vbTab, lines(1))
    End Sub

    <Fact>
    Public Sub InputWebManualPutsSavedValuesBack()
        Ui.Run(Sub(u)
                   Dim m As frmMain = SaveForm(u)
                   File.WriteAllText(pagePath, PAGE.Replace("alice", "bob").Replace("secret", "x").Replace("hello", "bye") _
                       .Replace("<option value=""g"" selected>", "<option value=""g"">").Replace(" checked>", ">"))
                   u.Post(Sub() m.mnuWebFormInput.PerformClick())
                   u.WaitFor("the filled page", Function() File.ReadAllText(pagePath).Contains("value=""l"" checked"))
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

End Class
