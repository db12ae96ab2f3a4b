Public Class StartTests

    Public Sub New()
        Ui.Reset()
    End Sub

    <Fact>
    Public Sub StartMakesSettingsAndDatThenEnds()
        Ui.Run(Sub(u)
                   Dim m As frmMain = u.Main()
                   u.Post(Sub() m.mnuEnd.PerformClick())
                   u.WaitFor("the end", Function() m.IsDisposed Or Not Application.OpenForms.Cast(Of Form).Contains(m))
               End Sub)
        Dim xml As String = File.ReadAllText(Ui.AppPath & "Env\Env.xml")
        Assert.Contains("<MainLoopTimer>2000</MainLoopTimer>", xml)
        Assert.Contains("<Password>" & clsEnv.NONPASS & "</Password>", xml)
        Assert.True(Directory.Exists(Ui.AppPath & "Dat"))
        Assert.Contains("-----E N D-----", Ui.Log())
    End Sub

End Class
