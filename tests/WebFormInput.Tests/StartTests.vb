''' <summary>
''' Start, licence, version, web page and end, and the program's utility calls.
''' </summary>
Public Class StartTests

    ''' <summary>
    ''' Each test starts with no settings, data, licence file or log.
    ''' </summary>
    Public Sub New()
        Ui.Reset()
    End Sub

    <Fact>
    Public Sub StartMakesSettingsAndDatThenEnds()
        Ui.Run(Sub(u)
                   Dim m As frmMain = u.Main()
                   u.Post(Sub() m.mnuEnd.PerformClick())
                   u.WaitFor("the end", Function() Not Application.OpenForms.Cast(Of Form).Contains(m))
               End Sub)
        Dim xml As String = File.ReadAllText(Ui.AppPath & "Env/Env.xml")
        Assert.Contains("<MainLoopTimer>2000</MainLoopTimer>", xml)
        Assert.Contains("<Password>" & clsEnv.NONPASS & "</Password>", xml)
        Assert.True(Directory.Exists(Ui.AppPath & "Dat"))
        Assert.Contains("-----E N D-----", Ui.Log())
    End Sub

    <Fact>
    Public Sub CorruptSettingsAreInitializedOnYes()
        Directory.CreateDirectory(Ui.AppPath & "Env")
        File.WriteAllText(Ui.AppPath & "Env/Env.xml", "<clsEnvF><MainLoopTimer>")
        Ui.Run(Sub(u)
                   u.Answer("reading failure", "OK")
                   u.Answer("Initialize all the environmental setting", "Yes")
                   Dim m As frmMain = u.Main()
                   u.WaitFor("the menus", Function() m.mnuWebFormSave.Enabled)
               End Sub, trial:=False)
        Assert.Contains("<MainLoopTimer>2000</MainLoopTimer>", File.ReadAllText(Ui.AppPath & "Env/Env.xml"))
        Assert.Contains("Deserialize Error", Ui.Log())
    End Sub

    <Fact>
    Public Sub LicenceWrongKeyThenReEvaluationFromTheMenu()
        Assert.False(clsLicense.LicCheck())
        Ui.Run(Sub(u)
                   u.Answer("License Error", "OK")
                   Dim fl As frmLicense = u.Dialog(Of frmLicense)()
                   u.Post(Sub()
                              fl.txtLicense.Text = "WebFormInput"
                              fl.btnOK.PerformClick()
                          End Sub)
                   u.Answer("License Key NG", "OK")
                   Dim m As frmMain = u.Main()
                   Assert.False(m.blnLicenseOK)
                   Assert.False(m.mnuWebFormSave.Enabled)

                   u.Post(Sub() m.mnuLicense.PerformClick())
                   fl = u.Dialog(Of frmLicense)()
                   ' Re-evaluation from the licence dialog must enable the menus and write a
                   ' License.dat that starts with "***".
                   u.Post(Sub() fl.reevaluation.PerformClick())
                   u.Answer("reevaluate", "Yes")
                   u.Answer("Reevaluation setting", "OK")
                   u.WaitFor("the menus", Function() m.mnuWebFormSave.Enabled And m.mnuPassword.Enabled)
               End Sub, trial:=False)
        Assert.True(clsLicense.LicCheck())
        Assert.StartsWith("***", File.ReadAllText(Ui.AppPath & "License.dat"))
    End Sub

    <Fact>
    Public Sub VersionInfoShowsTheVersion()
        Ui.Run(Sub(u)
                   Dim m As frmMain = u.Main()
                   u.Post(Sub() m.mnuVersion.PerformClick())
                   ' The version box text carries the program name and version.
                   u.Answer("WebFormInput Ver.1.0.0.0", "OK")
               End Sub)
    End Sub

    <Fact>
    Public Sub MyShellPassesArgumentsAndWaits()
        Dim script As String = Ui.AppPath & "args.sh"
        ' The script sleeps one second before writing, so args.txt exists right after the call
        ' only if MyShell waited. The quoted "two three" must arrive as one argument.
        File.WriteAllText(script, "#!/bin/sh" & vbLf & "sleep 1; printf '%s\n' ""$@"" > """ & Ui.AppPath & "args.txt""" & vbLf)
        Process.Start("chmod", "+x " & script).WaitForExit()
        ' Removes a file left by an earlier run, so that only this call can produce it.
        File.Delete(Ui.AppPath & "args.txt")
        clsUtil.MyShell(script & " one ""two three""", ProcessWindowStyle.Hidden, True)
        Assert.Equal({"one", "two three"}, File.ReadAllLines(Ui.AppPath & "args.txt"))
    End Sub

    <Fact>
    Public Sub DeleteDirectoryRemovesReadOnlyTree()
        Dim root As String = Ui.AppPath & "tree"
        Directory.CreateDirectory(root & "/sub")
        File.WriteAllText(root & "/sub/a.txt", "a")
        File.SetAttributes(root & "/sub/a.txt", FileAttributes.ReadOnly)
        ' The read-only file inside a subfolder must not stop the delete.
        clsUtil.DeleteDirectory(root)
        Assert.False(Directory.Exists(root))
        ' A second call on a folder that is gone must not throw.
        clsUtil.DeleteDirectory(root)
    End Sub

    <Fact>
    Public Sub Base64GivesBackWhatItEncoded()
        ' Lengths 1 to 5 cover all three padding cases: 1 byte gives "==", 2 give "=" and 3 give
        ' none. Bytes from 250 up set the high bits: 250 is 11111010, whose top six bits 111110
        ' give 62, '+', and 252 gives 63, '/'.
        For n As Integer = 1 To 5
            Dim data() As Byte = Enumerable.Range(250, n).Select(Function(x) CByte(x Mod 256)).ToArray()
            Dim text As String = clsBase64.Base64Encode(data)
            Assert.Equal(Convert.ToBase64String(data), text)
            Assert.Equal(data, clsBase64.Base64Decode(text))
        Next
    End Sub

End Class
