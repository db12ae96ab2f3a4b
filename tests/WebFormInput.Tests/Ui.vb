Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program as its user does: clsMain.Main on a UI thread of its own, while the test's
''' script, on another thread, waits for the program's forms and clicks them.
''' </summary>
Friend Class Ui

    Friend Shared ReadOnly AppPath As String

    Shared Sub New()
        ' xunit's test domain names its base folder without the closing separator that the program,
        ' started as an exe, finds there.
        Dim setup As AppDomainSetup = GetType(AppDomain).GetProperty("SetupInformationNoCopy", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(AppDomain.CurrentDomain)
        If Not setup.ApplicationBase.EndsWith("/") Then setup.ApplicationBase &= "/"
        clsMain.AppPath = AppDomain.CurrentDomain.BaseDirectory
        AppPath = clsMain.AppPath
    End Sub
    Private ctl As Control

    ''' <summary>
    ''' Clears what the program keeps beside itself and in its Shared fields, as before a first start.
    ''' </summary>
    Friend Shared Sub Reset()
        clsUtil.DeleteDirectory(AppPath & "Env")
        clsUtil.DeleteDirectory(AppPath & "Dat")
        File.Delete(AppPath & "License.dat")
        File.Delete(AppPath & "WebFormInput.log")
        clsEnv.Fields = New clsEnv.clsEnvF
        clsEnv.PassCheckOk = False
        clsLicense.Licensekey = ""
        modSetForm.strPswUrlBak = ""
        Environment.SetEnvironmentVariable("IE_PAGES", "")
    End Sub

    ''' <summary>
    ''' Starts the program, with the trial started the product's way (SetLicEva) unless trial is
    ''' False, runs script, and ends the program if the script did not.
    ''' </summary>
    Friend Shared Sub Run(ByVal script As Action(Of Ui), Optional ByVal trial As Boolean = True)
        Dim u As New Ui
        Dim err As Exception = Nothing
        If trial Then clsLicense.SetLicEva()
        Dim mainDone As Boolean = False
        Dim t As New Thread(Sub()
                                u.ctl = New Control
                                Dim h As IntPtr = u.ctl.Handle
                                ' The main form that clsMain.Main runs.
                                Dim main As frmMain = Global.WebFormInput.My.MyProject.Forms.frmMain
                                Dim drv As New Thread(Sub()
                                                          Try
                                                              script(u)
                                                          Catch ex As Exception
                                                              err = ex
                                                          End Try
                                                          ' Ends the program: its open dialogs first, then End.
                                                          Dim limit As Date = Now.AddSeconds(20)
                                                          Do Until mainDone Or Now > limit
                                                              u.Post(Sub() CloseTop(main))
                                                              Thread.Sleep(300)
                                                          Loop
                                                      End Sub)
                                drv.Start()
                                clsMain.Main()
                                mainDone = True
                                While drv.IsAlive
                                    Application.DoEvents()
                                    Thread.Sleep(20)
                                End While
                            End Sub)
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        Dim ended As Boolean = t.Join(60000)
        If err IsNot Nothing Then System.Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(err).Throw()
        Assert.True(ended, "the program did not end")
    End Sub

    ''' <summary>
    ''' Ends the program as its user does: closes the open dialog, else clicks End in the tray menu,
    ''' between rounds. Inside the program's Application.DoEvents a round or a menu's work is still
    ''' running (the tray menu is hidden while a fill runs), so End waits for the next try.
    ''' </summary>
    Private Shared Sub CloseTop(ByVal main As frmMain)
        Dim f As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(x) x.Visible AndAlso x.Modal)
        If f IsNot Nothing Then
            f.DialogResult = DialogResult.Cancel
        ElseIf Not main.IsDisposed AndAlso Not New StackTrace().GetFrames().Any(Function(x) x.GetMethod().Name = "DoEvents") Then
            main.mnuEnd.PerformClick()
        End If
    End Sub

    Friend Sub Post(ByVal a As Action)
        ctl.BeginInvoke(a)
    End Sub

    ''' <summary>
    ''' Clicks an item of a drop-down menu: the menu raises ItemClicked, as on a mouse click (Mono's
    ''' PerformClick raises only the item's Click).
    ''' </summary>
    Friend Sub ClickItem(ByVal menu As ToolStrip, ByVal index As Integer)
        Post(Sub() GetType(ToolStrip).GetMethod("OnItemClicked", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic) _
                 .Invoke(menu, {New ToolStripItemClickedEventArgs(menu.Items(index))}))
    End Sub

    Friend Function Eval(Of T)(ByVal f As Func(Of T)) As T
        Return CType(ctl.Invoke(f), T)
    End Function

    ''' <summary>
    ''' Polls pred from the script's thread: an Invoke into the program while it pumps its own
    ''' messages (Application.DoEvents) would keep Mono's message loop from ever ending.
    ''' </summary>
    Friend Sub WaitFor(ByVal what As String, ByVal pred As Func(Of Boolean))
        Dim limit As Date = Now.AddSeconds(30)
        Do Until Holds(pred)
            If Now > limit Then Throw New TimeoutException("waited for " & what)
            Thread.Sleep(50)
        Loop
    End Sub

    Private Shared Function Holds(ByVal pred As Func(Of Boolean)) As Boolean
        Try
            Return pred()
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>The program's main form, once it has started and hidden itself in the tray.</summary>
    Friend Function Main() As frmMain
        Dim f As frmMain = Eval(Function() Global.WebFormInput.My.MyProject.Forms.frmMain)
        WaitFor("the start", Function() Not f.Visible)
        Return f
    End Function

    ''' <summary>Waits for a modal dialog of type T, or a message box whose text holds text.</summary>
    Friend Function Dialog(Of T As Form)(Optional ByVal text As String = Nothing) As T
        Dim found As T = Nothing
        WaitFor(If(text, GetType(T).Name), Function()
                                                found = Application.OpenForms.OfType(Of T).FirstOrDefault(Function(f) f.Visible AndAlso f.Modal AndAlso (text Is Nothing OrElse ShownText(f).Contains(text)))
                                                Return found IsNot Nothing
                                            End Function)
        Return found
    End Function

    ''' <summary>
    ''' Answers the message box whose text holds text with its button, and waits for it to close.
    ''' </summary>
    Friend Sub Answer(ByVal text As String, ByVal button As String)
        Dim f As Form = Dialog(Of Form)(text)
        Post(Sub() f.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = button).PerformClick())
        Closed(f)
    End Sub

    ''' <summary>Fills frmPasswd's fields and presses OK.</summary>
    Friend Sub Password(ByVal pw1 As String, Optional ByVal pw2 As String = Nothing)
        Dim f As frmPasswd = Dialog(Of frmPasswd)()
        Post(Sub()
                 f.txtPasswd1.Text = pw1
                 If pw2 IsNot Nothing Then f.txtPasswd2.Text = pw2
                 f.btnOK.PerformClick()
             End Sub)
    End Sub

    Friend Sub Closed(ByVal f As Form)
        WaitFor("the close of " & f.Text, Function() Not f.Visible)
    End Sub

    Private Shared Function ShownText(ByVal f As Form) As String
        ' A message box keeps its text in a field of its own.
        Return f.Text & String.Concat(f.GetType().GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic) _
            .Where(Function(x) x.FieldType Is GetType(String)).Select(Function(x) CStr(x.GetValue(f))))
    End Function

    Friend Const KEY As String = "YOUR_CRYPT_KEY"

    ''' <summary>
    ''' Writes a saved form as the program keeps it: a data file named stamp holding one field (the
    ''' text input "user" of form "f1"), and its line in Dat\Site.lst. Call between Reset and Run.
    ''' </summary>
    Friend Shared Sub WriteSavedForm(ByVal stamp As String, ByVal name As String, ByVal url As String, ByVal value As String)
        Directory.CreateDirectory(AppPath & "Dat")
        Dim f(19) As String
        f(0) = "Sign up"
        f(1) = url
        f(2) = "f1"
        f(3) = "input"
        f(4) = "text"
        f(5) = "user"
        f(6) = clsCriptDes3.CryptDesStrs("10" & Chr(2) & Chr(3) & value, True, KEY)
        f(10) = name
        f(19) = stamp
        File.WriteAllText(AppPath & "Dat/" & stamp, String.Join(vbTab, f) & vbCrLf)
        File.AppendAllText(AppPath & "Dat/Site.lst", stamp & vbTab & clsCriptDes3.CryptDesStrs(clsEnv.Fields.VersionDate2, True, KEY) & vbCrLf)
    End Sub

    Friend Shared Function SavedFields(ByVal stamp As String) As String()
        Return File.ReadAllLines(AppPath & "Dat/" & stamp)(0).Split(vbTab)
    End Function

    Friend Shared Function Log() As String
        Return File.ReadAllText(AppPath & "WebFormInput.log")
    End Function

End Class
