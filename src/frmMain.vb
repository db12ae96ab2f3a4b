Option Strict Off

Imports System.IO
Imports System.Diagnostics.Debug
Imports mshtml
Imports Microsoft.Win32

''' <summary>
''' Main form of a program that runs from the notification area and saves, edits and refills web
''' form data. Saved records live in encrypted data files under the Dat folder, which ReadFormData
''' loads into colSiteList while it rebuilds the numbered menus. Menu handlers rewrite those files
''' and then reload them. tmrMain applies the values on each tick through SetWebFormValue, using
''' opeMode and strFocused.
''' </summary>
Public Class frmMain

#Region " 定数宣言 "

#End Region

#Region " メンバ変数定義 "

    ''' <summary>
    ''' mnuOrderTitle_Click sets this to False before showing frmOrder and reloads the records only
    ''' if it is True once the dialog closes. It is Public, so code outside this form can set it.
    ''' </summary>
    Public blnOrderOK As Boolean
    ''' <summary>
    ''' Holds the 1-based index into colSiteList of the record set picked in mnuEdit.
    ''' mnuEdit_ItemClicked sets it just before frmEditData is shown.
    ''' </summary>
    Public intEditData As Integer
    ''' <summary>
    ''' Read after frmEditData closes. When True, the chosen record set is written back to its data
    ''' file before the reload.
    ''' </summary>
    Public blnEditDataOK As Boolean
    ''' <summary>
    ''' Before frmRename is shown, this holds the current data name (field 10 of the set's first
    ''' record). After the dialog it is read back as the new name when blnRenameOK is True.
    ''' </summary>
    Public strRenameTitle As String                         'データ名変更用バッファ
    ''' <summary>
    ''' When True after frmRename closes, the record set's file is rewritten with strRenameTitle as
    ''' field 10 of every record.
    ''' </summary>
    Public blnRenameOK As Boolean
    ''' <summary>
    ''' Checked after frmLicense closes. The menus and the main timer are enabled only if this is
    ''' True and clsLicense.LicCheck also passes.
    ''' </summary>
    Public blnLicenseOK As Boolean
    ''' <summary>
    ''' Result of the password dialog. Each protected handler first sets it to True, so it stays
    ''' True when no password is configured. A False value after frmPasswd makes the handler exit
    ''' without changing anything.
    ''' </summary>
    Public blnPasswdOK As Boolean
    ''' <summary>
    ''' Set to False before frmPasswd is shown to check the existing password. Set to True before it
    ''' is shown when a password is about to be entered: after a successful check, or when none
    ''' exists yet.
    ''' </summary>
    Public blnPasswdSet As Boolean
    Public colSelectDat As Collection                       '選択データ
    Public intSelectDat As Integer                          '選択データIndex

    ''' <summary>
    ''' Collection of record sets, one per data file listed in Site.lst. Each set is a Collection of
    ''' String(19) arrays. Field 10 of the first array is the data name, field 18 the auto-input
    ''' flag and field 19 the data file name. Menu entry "n:" maps to colSiteList(n), because
    ''' Collection indexes start at 1.
    ''' </summary>
    Public colSiteList As New Collection
    ''' <summary>
    ''' Collection of String(1) arrays from Fcus.lst. Element 0 is the menu title and element 1 is
    ''' the decrypted text with its random prefix removed. Menu entry "n:" in mnuFocused maps to
    ''' colFcusList(n).
    ''' </summary>
    Public colFcusList As New Collection

    ''' <summary>
    ''' Handlers that rewrite the data files or change opeMode and strFocused take SyncLock on this
    ''' object around that work, and so does the timer tick that applies the values.
    ''' </summary>
    Private LockObj As New Object()

    ''' <summary>
    ''' Mode passed to SetWebFormValue on the next tmrMain tick. It is 0 normally, 1 after
    ''' mnuWebFormInput and 2 after an mnuAuto toggle. The tick resets it to 0, so a non-zero mode
    ''' is applied once only.
    ''' </summary>
    Private opeMode As Integer = 0
    ''' <summary>
    ''' Text chosen from mnuFocused, passed to SetWebFormValue on the next tick and then cleared by
    ''' that tick.
    ''' </summary>
    Private strFocused As String = ""

    ''' <summary>
    ''' Separator between a random two-digit prefix and a value before encryption. Example: "47"
    ''' &amp; strPSep &amp; "abc" is encrypted on save. On read the decrypted text has the separator
    ''' at index 2, so Substring(2 + 2) gives back "abc". A decrypted value without the separator is
    ''' kept whole.
    ''' </summary>
    Public strPSep As String = Chr(2) & Chr(3)

#End Region

#Region " フォームロード "

    ''' <summary>
    ''' フォームロード時
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim strApp As String
        Dim strFnc As String

        ' Frame 0 of a StackTrace built here is this method itself. strApp gets the declaring
        ' class's full name and strFnc the method name, and both label the trace log and error
        ' messages. Every handler below repeats this pattern.
        Dim st As StackTrace = New StackTrace(False)
        strApp = st.GetFrame(0).GetMethod().ReflectedType.FullName
        strFnc = st.GetFrame(0).GetMethod().Name

        Try
            WriteTraceLog(strApp & "-----START-----", Nothing)

            ' The title bar shows the ProductVersion from the running assembly's file version
            ' resource. mnuVersion_Click shows FileVersion instead, and the two can differ.
            Dim fi As System.Diagnostics.FileVersionInfo = _
      System.Diagnostics.FileVersionInfo.GetVersionInfo( _
      System.Reflection.Assembly.GetExecutingAssembly().Location)
            Me.Text = clsMain.ProgTitle & " (Ver." & fi.ProductVersion & ")"
            lblMessage.Text = clsMain.ProgTitle & " Execute..."

            '共通設定読込
            Call clsEnv.initialize()

            ' Password is compared with the clsEnv.NONPASS sentinel. With a password set,
            ' PasswdOne decides whether mnuPswLockOne or mnuPswLockEna is checked. With no
            ' password, mnuPswLockDis is checked and mnuPswLockOne keeps whatever state it already
            ' had.
            If clsEnv.Fields.Password <> clsEnv.NONPASS Then

                If clsEnv.Fields.PasswdOne = True Then
                    mnuPswLockEna.Checked = False
                    mnuPswLockOne.Checked = True
                Else
                    mnuPswLockEna.Checked = True
                    mnuPswLockOne.Checked = False
                End If
                mnuPswLockDis.Checked = False

            Else

                mnuPswLockEna.Checked = False
                mnuPswLockDis.Checked = True

            End If

            ' AppPath is joined to "Dat" with no separator, here and in every file path below, so
            ' AppPath must already end with a path separator.
            If Not Directory.Exists(clsMain.AppPath & "Dat") Then
                Directory.CreateDirectory(clsMain.AppPath & "Dat")
            End If

            ' Sets the tray icon's tooltip text. The data files are not read in this handler; its
            ' last step enables tmrInit, whose tick loads them after the form has finished
            ' loading.
            nicMain.Text = clsMain.ProgTitle

            '初期処理
            tmrInit.Enabled = True

        Catch ex As Exception
            Call SystemError(strApp & "." & strFnc, ex)

        End Try

    End Sub

    ''' <summary>
    ''' フォーム情報 読込
    ''' </summary>
    Private Sub ReadFormData()

        ' The list and all four menus are rebuilt from scratch. Each menu number therefore comes
        ' from Items.Count and always matches the record set's index in colSiteList.
        colSiteList = New Collection
        mnuAuto.Items.Clear()
        mnuRename.Items.Clear()
        mnuDelete.Items.Clear()
        mnuEdit.Items.Clear()

        Dim stIn As StreamReader = Nothing

        Try

            Dim strBuf As String
            Dim strBf() As String

            ' Site.lst has one line per record set: the data file name, a tab, then the encrypted
            ' version tag. If Site.lst is missing, the constructor throws, the empty Catch
            ' swallows it and the Finally adds the disabled "None" entries.
            stIn = New StreamReader(clsMain.AppPath & "Dat\Site.lst")
            While stIn.Peek() >= 0
                strBuf = stIn.ReadLine()
                ' Appending a tab guarantees that strBf(1) exists even on a line with no tab. For
                ' example, "a.dat" splits into {"a.dat", ""}.
                strBf = Split(strBuf & vbTab, vbTab)
                ' Only lines whose decrypted tag equals clsEnv.Fields.VersionDate2 are loaded.
                ' Other lines are skipped silently and get no menu entry.
                If clsCriptDes3.CryptDesStrs(strBf(1), False, "YOUR_CRYPT_KEY") = clsEnv.Fields.VersionDate2 Then
                    Dim colsite As New Collection
                    Dim stIn1 As StreamReader = Nothing
                    Try
                        ' Opens the data file named in the first column, relative to the Dat
                        ' folder.
                        stIn1 = New StreamReader(clsMain.AppPath & "Dat\" & strBf(0))
                        While stIn1.Peek() >= 0
                            Dim strBuf1 As String
                            Dim strBf1() As String
                            strBuf1 = stIn1.ReadLine()
                            ' The 19 appended tabs make sure indexes 0 to 19 always exist. A line
                            ' holding only "a<TAB>b" splits into 21 elements, with fields 2 to 19
                            ' empty.
                            strBf1 = Split(strBuf1 & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & _
                                                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab, vbTab)
                            ' A new 20-element array is made for every line, so each record in
                            ' colsite is a separate array.
                            Dim param(19) As String
                            Dim intPsp As Integer
                            param(0) = strBf1(0)                                'Title
                            param(1) = strBf1(1)                                'URL
                            param(2) = strBf1(2)                                'Form
                            param(3) = strBf1(3)                                'Tag
                            param(4) = strBf1(4)                                'Type
                            param(5) = strBf1(5)                                'Name
                            ' The value column is the only encrypted field per record. It is
                            ' decrypted and then loses its random prefix, as described for
                            ' strPSep.
                            param(6) = clsCriptDes3.CryptDesStrs(strBf1(6), False, "YOUR_CRYPT_KEY")    'Value
                            intPsp = param(6).IndexOf(strPSep)
                            If 0 <= intPsp Then
                                param(6) = param(6).Substring(intPsp + strPSep.Length)
                            End If
                            param(7) = strBf1(7)                                'Checked
                            param(8) = strBf1(8)                                '予約
                            param(9) = strBf1(9)                                '予約
                            param(10) = strBf1(10)                              'データ名
                            param(11) = strBf1(11)                              '予約
                            param(12) = strBf1(12)                              '予約
                            param(13) = strBf1(13)                              '予約
                            param(14) = strBf1(14)                              '予約
                            param(15) = strBf1(15)                              'フォーム入力回数
                            param(16) = strBf1(16)                              'Hit count
                            param(17) = strBf1(17)                              '予約
                            param(18) = strBf1(18)                              'Auto input

                            param(19) = strBf1(19)                              'Data file

                            colsite.Add(param)
                            ' Lets the UI process messages between records, so other events can
                            ' run while this rebuild is still under way.
                            Application.DoEvents()
                        End While
                    Catch ex As System.Exception
                    Finally
                        ' An error while reading one data file ends only that file. Records read
                        ' before the error are kept, and the reader is closed here.
                        If Not stIn1 Is Nothing Then stIn1.Close()
                    End Try

                    ' An empty data file, or one that fails on its first line, adds nothing. That
                    ' keeps menu numbers equal to colSiteList indexes.
                    If colsite.Count > 0 Then
                        colSiteList.Add(colsite)
                        ' The menu text is "n:name", with the name taken from field 10 of the
                        ' set's first record. Handlers use only the part before the first colon,
                        ' so "3:Mail:login" still selects set 3.
                        mnuAuto.Items.Add("" & mnuAuto.Items.Count + 1 & ":" & colsite(1)(10)) '2010/04/24
                        mnuRename.Items.Add("" & mnuRename.Items.Count + 1 & ":" & colsite(1)(10)) '2010/04/24
                        mnuDelete.Items.Add("" & mnuDelete.Items.Count + 1 & ":" & colsite(1)(10)) '2010/04/24
                        mnuEdit.Items.Add("" & mnuEdit.Items.Count + 1 & ":" & colsite(1)(10)) '2010/04/24

                        ' A non-empty field 18 in the first record marks the set for auto input
                        ' and shows a check mark. mnuAuto_ItemClicked toggles this field.
                        If colsite(1)(18) <> "" Then
                            CType(mnuAuto.Items(mnuAuto.Items.Count - 1), ToolStripMenuItem).Checked = True
                        Else
                            CType(mnuAuto.Items(mnuAuto.Items.Count - 1), ToolStripMenuItem).Checked = False
                        End If

                    End If
                End If
            End While
        Catch ex As System.Exception
        Finally
            If Not stIn Is Nothing Then stIn.Close()
            ' With no sets loaded, each menu gets one disabled "None" entry. The item handlers
            ' also exit early when colSiteList is empty.
            If colSiteList.Count <= 0 Then
                mnuAuto.Items.Add("None")
                mnuAuto.Items(mnuAuto.Items.Count - 1).Enabled = False
                mnuRename.Items.Add("None")
                mnuRename.Items(mnuRename.Items.Count - 1).Enabled = False
                mnuDelete.Items.Add("None")
                mnuDelete.Items(mnuDelete.Items.Count - 1).Enabled = False
                mnuEdit.Items.Add("None")
                mnuEdit.Items(mnuEdit.Items.Count - 1).Enabled = False
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Focusテキスト 読込
    ''' </summary>
    Private Sub ReadFcusData()

        ' Same rebuild pattern as ReadFormData, for the focus text list and its menu.
        colFcusList = New Collection
        mnuFocused.Items.Clear()

        Dim stIn As StreamReader = Nothing

        Try

            Dim strBuf As String
            Dim strBf() As String

            ' Each Fcus.lst line holds a title, the encrypted text and an encrypted version tag,
            ' separated by tabs. Two appended tabs make strBf(2) exist even on short lines.
            stIn = New StreamReader(clsMain.AppPath & "Dat\Fcus.lst")
            While stIn.Peek() >= 0
                strBuf = stIn.ReadLine()
                strBf = Split(strBuf & vbTab & vbTab, vbTab)
                ' As in Site.lst, a line is used only when its decrypted tag matches VersionDate2.
                If clsCriptDes3.CryptDesStrs(strBf(2), False, "YOUR_CRYPT_KEY") = clsEnv.Fields.VersionDate2 Then
                    Dim strArr(1) As String
                    Dim intPsp As Integer

                    strArr(0) = strBf(0)
                    ' The text is decrypted and stripped of its random prefix, the same way as a
                    ' record's value field.
                    strArr(1) = clsCriptDes3.CryptDesStrs(strBf(1), False, "YOUR_CRYPT_KEY")
                    intPsp = strArr(1).IndexOf(strPSep)
                    If 0 <= intPsp Then
                        strArr(1) = strArr(1).Substring(intPsp + strPSep.Length)
                    End If
                    colFcusList.Add(strArr)
                    ' The menu number comes from Items.Count, so it matches the index in
                    ' colFcusList.
                    mnuFocused.Items.Add("" & mnuFocused.Items.Count + 1 & ":" & strBf(0))
                End If
            End While
        Catch ex As System.Exception
        Finally
            If Not stIn Is Nothing Then stIn.Close()
            ' With no entries loaded, mnuFocused shows a single disabled "None" item.
            If colFcusList.Count <= 0 Then
                mnuFocused.Items.Add("None")
                mnuFocused.Items(mnuFocused.Items.Count - 1).Enabled = False
            End If
        End Try
    End Sub

#End Region

#Region " システム終了 "

    ''' <summary>
    ''' フォームクロース時
    ''' </summary>
    Private Sub frmMain_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        Dim strApp As String
        Dim strFnc As String

        Dim st As StackTrace = New StackTrace(False)
        strApp = st.GetFrame(0).GetMethod().ReflectedType.FullName
        strFnc = st.GetFrame(0).GetMethod().Name

        Try
            '---排他制御開始---ロックを獲得

            SyncLock LockObj

                ' Stops the main timer so no tick runs after closing. Hiding the tray icon and
                ' clearing its Icon takes it out of the notification area as the form closes.
                tmrMain.Enabled = False
                nicMain.Visible = False
                nicMain.Icon = Nothing

                WriteTraceLog(strApp & "-----E N D-----", Nothing)

            End SyncLock

        Catch ex As System.Exception
            Call SystemError(strApp & "." & strFnc, ex)

        End Try

    End Sub

#End Region

#Region " フォームデータ保存 "

    ''' <summary>
    ''' フォームデータ保存
    ''' </summary>
    Private Sub mnuWebFormSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuWebFormSave.Click

        Dim strApp As String
        Dim strFnc As String

        Dim st As StackTrace = New StackTrace(False)
        strApp = st.GetFrame(0).GetMethod().ReflectedType.FullName
        strFnc = st.GetFrame(0).GetMethod().Name

        Try
            '---排他制御開始---ロックを獲得

            SyncLock LockObj

                '213K_2003/04/04_フォームデータ読込---

                Dim colList As Collection = GetWebFormValue()

                'パスワードロック時には無条件にフォームデータ保存するように修正(リポートNo.70)

                If colList.Count > 0 Then

                    ' Field 19 of the first captured record names the data file written below. The
                    ' new set is appended to colSiteList so that Site.lst, rebuilt from the list,
                    ' includes it.
                    Call colSiteList.Add(colList)

                    'フォームリストへの書き込み
                    Dim stOut1 As StreamWriter = Nothing
                    Try
                        ' Opens with append set to False, so an existing file of the same name is
                        ' replaced.
                        stOut1 = New StreamWriter(clsMain.AppPath & "Dat\" & colList(1)(19), False)

                        '保存して終わり、使用不可でも常に保存

                        Dim intInp1 As Integer
                        For intInp1 = 1 To colList.Count
                            Dim rnd1 As System.Random = New System.Random(System.Environment.TickCount)   'ランダム数を発生させるためのシーズン用の関数
                            ' Next(10, 99) returns 10 to 98, so the prefix is always two digits.
                            ' ReadFormData discards it after decryption.
                            Dim nn1 As Integer = rnd1.Next(10, 99)
                            ' In memory field 6 holds the plain value. Only the written copy is
                            ' encrypted, together with its prefix.
                            Dim str1 As String = colList(intInp1)(6)
                            str1 = nn1 & strPSep & str1

                            ' Writes the 20 fields tab-separated, in the same order ReadFormData
                            ' splits them.
                            stOut1.WriteLine("" & colList(intInp1)(0) & vbTab & colList(intInp1)(1) & vbTab & colList(intInp1)(2) & vbTab & colList(intInp1)(3) & vbTab & colList(intInp1)(4) & vbTab & colList(intInp1)(5) & vbTab & _
                                             clsCriptDes3.CryptDesStrs(str1, True, "YOUR_CRYPT_KEY") & vbTab & colList(intInp1)(7) & vbTab & colList(intInp1)(8) & vbTab & colList(intInp1)(9) & vbTab & colList(intInp1)(10) & vbTab & colList(intInp1)(11) & vbTab & _
                                             colList(intInp1)(12) & vbTab & colList(intInp1)(13) & vbTab & colList(intInp1)(14) & vbTab & colList(intInp1)(15) & vbTab & colList(intInp1)(16) & vbTab & colList(intInp1)(17) & vbTab & _
                                             colList(intInp1)(18) & vbTab & colList(intInp1)(19))

                        Next

                    Catch ex As System.Exception
                        ' Rethrowing sends the error to the outer Catch, which reports it.
                        ' Site.lst is then not rewritten.
                        Throw
                    Finally
                        If Not stOut1 Is Nothing Then stOut1.Close()

                    End Try

                    'サイトリストへの書き込み
                    Dim stOut As StreamWriter = Nothing
                    Try

                        ' Site.lst is rewritten whole from colSiteList, one line per set. Each
                        ' line holds the file name from the set's first record and the current
                        ' VersionDate2, encrypted.
                        stOut = New StreamWriter(clsMain.AppPath & "Dat\Site.lst", False)

                        Dim intInpt As Integer
                        For intInpt = 1 To colSiteList.Count
                            stOut.WriteLine("" & colSiteList(intInpt)(1)(19) & vbTab & clsCriptDes3.CryptDesStrs(clsEnv.Fields.VersionDate2, True, "YOUR_CRYPT_KEY"))
                        Next

                    Catch ex As System.Exception
                        Throw
                    Finally
                        If Not stOut Is Nothing Then stOut.Close()

                    End Try
                    ' Reloading re-reads both files from disk, so the menus show the new set under
                    ' its final number.
                    ReadFormData()

                Else

                    ' Shown when GetWebFormValue returns an empty collection.
                    Call MessageBox.Show("フォームデータが存在しません。　　　" & vbCrLf & _
                    "(There are not form data)", clsMain.ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)

                End If

            End SyncLock

        Catch ex As System.Exception
            Call SystemError(strApp & "." & strFnc, ex)
        End Try

    End Sub

#End Region

#Region " フォーム入力 "

    ''' <summary>
    ''' フォーム入力
    ''' </summary>
    Private Sub mnuWebFormInput_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuWebFormInput.Click

        Dim strApp As String
        Dim strFnc As String

        Dim st As StackTrace = New StackTrace(False)
        strApp = st.GetFrame(0).GetMethod().ReflectedType.FullName
        strFnc = st.GetFrame(0).GetMethod().Name

        Try
            '---排他制御開始---ロックを獲得

            SyncLock LockObj

                ' Hides the main menu, and DoEvents lets it close before the timer starts the
                ' input.
                mnuMain.Visible = False
                Application.DoEvents()

                ' Mode 1 is used by the next tick. Setting the interval to 1 ms and switching the
                ' timer off and on restarts it, so the tick fires almost at once. The tick then
                ' restores MainLoopTimer.
                opeMode = 1
                tmrMain.Interval = 1
                tmrMain.Enabled = False
                tmrMain.Enabled = True

            End SyncLock

        Catch ex As System.Exception
            Call SystemError(strApp & "." & strFnc, ex)
        End Try

    End Sub

#End Region

#Region " フォーム自動入力 "

    ''' <summary>
    ''' フォーム自動入力
    ''' </summary>
    Private Sub mnuAuto_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles mnuAuto.ItemClicked

        Dim strApp As String
        Dim strFnc As String

        Dim st As StackTrace = New StackTrace(False)
        strApp = st.GetFrame(0).GetMethod().ReflectedType.FullName
        strFnc = st.GetFrame(0).GetMethod().Name

        Try

            ' This check runs before the lock is taken. It also keeps the "None" entry from being
            ' parsed as a number.
            If colSiteList.Count <= 0 Then Exit Sub
            '---排他制御開始---ロックを獲得

            SyncLock LockObj

                '入力中は、メインメニューを非表示にする

                mnuMain.Visible = False

                Dim mi As ToolStripMenuItem = CType(e.ClickedItem, ToolStripMenuItem)
                Dim strSelect() As String = Split(mi.Text, ":")

                ' With Option Strict Off, Int converts the text before the colon to a number, so
                ' "2:Shop" gives set 2.
                Dim lngSelect As Integer = Int(strSelect(0))
                Dim strTogl As String = ""

                ' Toggle: a checked item writes "" to field 18 and an unchecked one writes "1".
                ' The check mark itself comes from field 18 of the first record, set by
                ' ReadFormData.
                If Not mi.Checked Then strTogl = "1"

                Dim stOut As StreamWriter = Nothing

                Try

                    ' Rewrites the whole set's file, with field 18 replaced by strTogl in every
                    ' record and each value re-encrypted with a fresh prefix.
                    stOut = New StreamWriter(clsMain.AppPath & "Dat\" & colSiteList(lngSelect)(1)(19), False)
                    Dim intInpt As Integer
                    For intInpt = 1 To colSiteList(lngSelect).Count
                        Dim rnd As System.Random = New System.Random(System.Environment.TickCount)   'ランダム数を発生させるためのシーズン用の関数
                        Dim nn As Integer = rnd.Next(10, 99)
                        Dim str As String = colSiteList(lngSelect)(intInpt)(6)
                        str = nn & strPSep & str
                        stOut.WriteLine("" & colSiteList(lngSelect)(intInpt)(0) & vbTab & colSiteList(lngSelect)(intInpt)(1) & vbTab & colSiteList(lngSelect)(intInpt)(2) & vbTab & colSiteList(lngSelect)(intInpt)(3) & vbTab & colSiteList(lngSelect)(intInpt)(4) & vbTab & colSiteList(lngSelect)(intInpt)(5) & vbTab & _
                                            clsCriptDes3.CryptDesStrs(str, True, "YOUR_CRYPT_KEY") & vbTab & colSiteList(lngSelect)(intInpt)(7) & vbTab & colSiteList(lngSelect)(intInpt)(8) & vbTab & colSiteList(lngSelect)(intInpt)(9) & vbTab & colSiteList(lngSelect)(intInpt)(10) & vbTab & colSiteList(lngSelect)(intInpt)(11) & vbTab & _
                                             colSiteList(lngSelect)(intInpt)(12) & vbTab & colSiteList(lngSelect)(intInpt)(13) & vbTab & colSiteList(lngSelect)(intInpt)(14) & vbTab & colSiteList(lngSelect)(intInpt)(15) & vbTab & colSiteList(lngSelect)(intInpt)(16) & vbTab & colSiteList(lngSelect)(intInpt)(17) & vbTab & _
                                            strTogl & vbTab & colSiteList(lngSelect)(intInpt)(19))
                    Next
                Catch ex As System.Exception
                    Throw
                Finally
                    If Not stOut Is Nothing Then stOut.Close()

                End Try

                ' colSiteList itself is not edited here. The reload reads the new flag from disk
                ' and refreshes the check mark.
                ReadFormData()

                ' Mode 2 is applied on the next regular tick. The timer is not restarted, so it
                ' waits for the current MainLoopTimer interval.
                opeMode = 2

            End SyncLock

        Catch ex As System.Exception
            Call SystemError(strApp & "." & strFnc, ex)
        End Try

    End Sub

#End Region

#Region " 保存データレコードの順序変更 "

    ''' <summary>
    ''' 保存データレコードの順序変更
    ''' </summary>
    Private Sub mnuOrderTitle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOrderTitle.Click

        Dim strApp As String
        Dim strFnc As String

        Dim st As StackTrace = New StackTrace(False)
        strApp = st.GetFrame(0).GetMethod().ReflectedType.FullName
        strFnc = st.GetFrame(0).GetMethod().Name

        Try

            'パスワードロック変更 2010/04/03
            blnPasswdOK = True
            ' Password gate shared by the protected handlers. With a password configured,
            ' frmPasswd runs in check mode. After a successful check with PasswdOne set,
            ' clsEnv.PassCheckOk is set to True.
            If clsEnv.Fields.Password <> clsEnv.NONPASS Then
                blnPasswdSet = False
                frmPasswd.ShowDialog()
                If blnPasswdOK Then
                    If clsEnv.Fields.PasswdOne = True Then
                        clsEnv.PassCheckOk = True
                    End If
                End If
            End If

            If blnPasswdOK = False Then Exit Sub

            '---排他制御開始---ロックを獲得

            SyncLock LockObj

                ' Cleared before the dialog so that a stale True from an earlier run cannot
                ' trigger a reload.
                blnOrderOK = False

                frmOrder.ShowDialog()

                If blnOrderOK Then

                    ' The order is changed outside this form. Reloading rebuilds colSiteList and
                    ' the menu numbers from the files.
                    Call ReadFormData()

                End If

            End SyncLock

        Catch ex As System.Exception
            Call SystemError(strApp & "." & strFnc, ex)
        End Try

    End Sub

#End Region

#Region " 保存データレコードの名称変更 "

    ''' <summary>
    ''' 保存データレコードの名称変更
    ''' </summary>
    Private Sub mnuRename_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles mnuRename.ItemClicked

        Dim strApp As String
        Dim strFnc As String

        Dim st As StackTrace = New StackTrace(False)
        strApp = st.GetFrame(0).GetMethod().ReflectedType.FullName
        strFnc = st.GetFrame(0).GetMethod().Name

        Try

            If colSiteList.Count <= 0 Then Exit Sub
            'パスワードロック変更 2010/04/03
            blnPasswdOK = True
            If clsEnv.Fields.Password <> clsEnv.NONPASS Then
                blnPasswdSet = False
                frmPasswd.ShowDialog()
                If blnPasswdOK Then
                    If clsEnv.Fields.PasswdOne = True Then
                        clsEnv.PassCheckOk = True
                    End If
                End If
            End If

            If blnPasswdOK = False Then Exit Sub
            '---排他制御開始---ロックを獲得

            SyncLock LockObj


                '入力中は、メインメニューを非表示にする

                mnuMain.Visible = False

                Dim mi As ToolStripMenuItem = CType(e.ClickedItem, ToolStripMenuItem)
                ' Appending ":" makes strSelect(1) exist even when the text has no colon. The
                ' element is reused to hold the new name.
                Dim strSelect() As String = Split(mi.Text & ":", ":")

                Dim lngSelect As Integer = Int(strSelect(0))

                ' The dialog starts with the set's current name, taken from field 10 of its first
                ' record.
                strRenameTitle = colSiteList(lngSelect)(1)(10)
                Call frmRename.ShowDialog()


                If blnRenameOK Then
                    ' The new name replaces field 10 in every record of the set as it is written
                    ' below.
                    strSelect(1) = strRenameTitle

                    Dim stOut As StreamWriter = Nothing

                    Try

                        stOut = New StreamWriter(clsMain.AppPath & "Dat\" & colSiteList(lngSelect)(1)(19), False)
                        Dim intInpt As Integer
                        For intInpt = 1 To colSiteList(lngSelect).Count
                            Dim rnd As System.Random = New System.Random(System.Environment.TickCount)   'ランダム数を発生させるためのシーズン用の関数
                            Dim nn As Integer = rnd.Next(10, 99)
                            Dim str As String = colSiteList(lngSelect)(intInpt)(6)
                            str = nn & strPSep & str
                            stOut.WriteLine("" & colSiteList(lngSelect)(intInpt)(0) & vbTab & colSiteList(lngSelect)(intInpt)(1) & vbTab & colSiteList(lngSelect)(intInpt)(2) & vbTab & colSiteList(lngSelect)(intInpt)(3) & vbTab & colSiteList(lngSelect)(intInpt)(4) & vbTab & colSiteList(lngSelect)(intInpt)(5) & vbTab & _
                                             clsCriptDes3.CryptDesStrs(str, True, "YOUR_CRYPT_KEY") & vbTab & colSiteList(lngSelect)(intInpt)(7) & vbTab & colSiteList(lngSelect)(intInpt)(8) & vbTab & colSiteList(lngSelect)(intInpt)(9) & vbTab & strSelect(1) & vbTab & colSiteList(lngSelect)(intInpt)(11) & vbTab & _
                                             colSiteList(lngSelect)(intInpt)(12) & vbTab & colSiteList(lngSelect)(intInpt)(13) & vbTab & colSiteList(lngSelect)(intInpt)(14) & vbTab & colSiteList(lngSelect)(intInpt)(15) & vbTab & colSiteList(lngSelect)(intInpt)(16) & vbTab & colSiteList(lngSelect)(intInpt)(17) & vbTab & _
                                            colSiteList(lngSelect)(intInpt)(18) & vbTab & colSiteList(lngSelect)(intInpt)(19))
                        Next

                    Catch ex As System.Exception
                        Throw
                    Finally
                        If Not stOut Is Nothing Then stOut.Close()

                    End Try
                End If
                ' Runs even when the rename is cancelled, so the lists are always re-read from
                ' disk.
                Call ReadFormData()

            End SyncLock

        Catch ex As System.Exception
            Call SystemError(strApp & "." & strFnc, ex)
        End Try

    End Sub

#End Region

#Region " フォーム保存レコードの削除 "

    ''' <summary>
    ''' フォーム保存レコードの削除
    ''' </summary>
    Private Sub mnuDelete_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles mnuDelete.ItemClicked

        Dim strApp As String
        Dim strFnc As String

        Dim st As StackTrace = New StackTrace(False)
        strApp = st.GetFrame(0).GetMethod().ReflectedType.FullName
        strFnc = st.GetFrame(0).GetMethod().Name

        Try

            If colSiteList.Count <= 0 Then Exit Sub

            'パスワードロック変更 2010/04/03
            blnPasswdOK = True
            If clsEnv.Fields.Password <> clsEnv.NONPASS Then
                blnPasswdSet = False
                frmPasswd.ShowDialog()
                If blnPasswdOK Then
                    If clsEnv.Fields.PasswdOne = True Then
                        clsEnv.PassCheckOk = True
                    End If
                End If
            End If

            If blnPasswdOK = False Then Exit Sub
            '---排他制御開始---ロックを獲得

            SyncLock LockObj

                '入力中は、メインメニューを非表示にする

                mnuMain.Visible = False

                Dim mi As ToolStripMenuItem = CType(e.ClickedItem, ToolStripMenuItem)
                Dim strSelect() As String = Split(mi.Text & ":", ":")

                Dim lngSelect As Integer = Int(strSelect(0))

                ' Nothing is deleted or rewritten unless the user answers Yes.
                If MessageBox.Show("削除しますか？　　　　　　" & vbCrLf & _
                                   "(Do you delete it?)", clsMain.ProgTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    Try
                        ' Deletion errors are ignored. The set is still removed from colSiteList
                        ' and Site.lst, so a file that could not be deleted stays on disk but is
                        ' no longer listed.
                        File.Delete(clsMain.AppPath & "Dat\" & colSiteList(lngSelect)(1)(19))
                    Catch ex As System.Exception
                    End Try

                    ' Collection.Remove by index shifts later sets down by one. ReadFormData then
                    ' renumbers the menus to match.
                    colSiteList.Remove(lngSelect)

                    Dim stOut As StreamWriter = Nothing
                    Try
                        ' Site.lst is rebuilt from the remaining sets. Unlike the save path, an
                        ' error here is reported on the spot and not rethrown.
                        stOut = New StreamWriter(clsMain.AppPath & "Dat\Site.lst", False)
                        Dim intInpt As Integer
                        For intInpt = 1 To colSiteList.Count
                            stOut.WriteLine("" & colSiteList(intInpt)(1)(19) & vbTab & clsCriptDes3.CryptDesStrs(clsEnv.Fields.VersionDate2, True, "YOUR_CRYPT_KEY"))
                        Next
                    Catch ex As System.Exception
                        Call SystemError(strApp & "." & strFnc, ex)
                    Finally
                        If Not stOut Is Nothing Then stOut.Close()

                    End Try

                End If

                Call ReadFormData()

            End SyncLock

        Catch ex As System.Exception
            Call SystemError(strApp & "." & strFnc, ex)
        End Try

    End Sub

#End Region

#Region " フォーム保存レコードの編集 "

    ''' <summary>
    ''' フォーム保存レコードの編集
    ''' </summary>
    Private Sub mnuEdit_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles mnuEdit.ItemClicked

        Dim strApp As String
        Dim strFnc As String

        Dim st As StackTrace = New StackTrace(False)
        strApp = st.GetFrame(0).GetMethod().ReflectedType.FullName
        strFnc = st.GetFrame(0).GetMethod().Name

        Try

            If colSiteList.Count <= 0 Then Exit Sub

            'パスワードロック変更 2010/04/03
            blnPasswdOK = True
            If clsEnv.Fields.Password <> clsEnv.NONPASS Then
                blnPasswdSet = False
                frmPasswd.ShowDialog()
                If blnPasswdOK Then
                    If clsEnv.Fields.PasswdOne = True Then
                        clsEnv.PassCheckOk = True
                    End If
                End If
            End If

            If blnPasswdOK = False Then Exit Sub

            '---排他制御開始---ロックを獲得

            SyncLock LockObj

                '入力中は、メインメニューを非表示にする

                mnuMain.Visible = False

                Dim mi As ToolStripMenuItem = CType(e.ClickedItem, ToolStripMenuItem)
                Dim strSelect() As String = Split(mi.Text & ":", ":")

                Dim lngSelect As Integer = Int(strSelect(0))

                ' Passes the chosen set's 1-based index to frmEditData through this Public field.
                intEditData = lngSelect
                Call frmEditData.ShowDialog()

                If blnEditDataOK Then

                    Dim stOut As StreamWriter = Nothing

                    Try
                        ' Each record keeps its own fields 2 to 19. Fields 0 and 1 are taken from
                        ' the first record, so after saving every record in the file has the first
                        ' record's values there.
                        stOut = New StreamWriter(clsMain.AppPath & "Dat\" & colSiteList(lngSelect)(1)(19), False)
                        Dim intInpt As Integer
                        For intInpt = 1 To colSiteList(lngSelect).Count
                            Dim rnd As System.Random = New System.Random(System.Environment.TickCount)   'ランダム数を発生させるためのシーズン用の関数
                            Dim nn As Integer = rnd.Next(10, 99)
                            Dim str As String = colSiteList(lngSelect)(intInpt)(6)
                            str = nn & strPSep & str
                            stOut.WriteLine("" & colSiteList(lngSelect)(1)(0) & vbTab & colSiteList(lngSelect)(1)(1) & vbTab & colSiteList(lngSelect)(intInpt)(2) & vbTab & colSiteList(lngSelect)(intInpt)(3) & vbTab & colSiteList(lngSelect)(intInpt)(4) & vbTab & colSiteList(lngSelect)(intInpt)(5) & vbTab & _
                                             clsCriptDes3.CryptDesStrs(str, True, "YOUR_CRYPT_KEY") & vbTab & colSiteList(lngSelect)(intInpt)(7) & vbTab & colSiteList(lngSelect)(intInpt)(8) & vbTab & colSiteList(lngSelect)(intInpt)(9) & vbTab & colSiteList(lngSelect)(intInpt)(10) & vbTab & colSiteList(lngSelect)(intInpt)(11) & vbTab & _
                                             colSiteList(lngSelect)(intInpt)(12) & vbTab & colSiteList(lngSelect)(intInpt)(13) & vbTab & colSiteList(lngSelect)(intInpt)(14) & vbTab & colSiteList(lngSelect)(intInpt)(15) & vbTab & colSiteList(lngSelect)(intInpt)(16) & vbTab & colSiteList(lngSelect)(intInpt)(17) & vbTab & _
                                            colSiteList(lngSelect)(intInpt)(18) & vbTab & colSiteList(lngSelect)(intInpt)(19))
                        Next

                    Catch ex As System.Exception
                        Throw
                    Finally
                        If Not stOut Is Nothing Then stOut.Close()

                    End Try

                End If

                ReadFormData()

            End SyncLock

        Catch ex As System.Exception
            Call SystemError(strApp & "." & strFnc, ex)
        End Try

    End Sub

#End Region

#Region " 編集　Focusテキスト "

    ''' <summary>
    ''' Queues the chosen focus text for the next tmrMain tick without changing opeMode, so the text
    ''' is passed together with the current mode, normally 0.
    ''' </summary>
    Private Sub mnuFocused_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles mnuFocused.ItemClicked

        Dim strApp As String
        Dim strFnc As String

        Dim st As StackTrace = New StackTrace(False)
        strApp = st.GetFrame(0).GetMethod().ReflectedType.FullName
        strFnc = st.GetFrame(0).GetMethod().Name

        Try
            '---排他制御開始---ロックを獲得

            SyncLock LockObj


                '入力中は、メインメニューを非表示にする

                mnuMain.Visible = False
                Application.DoEvents()

                Dim mi As ToolStripMenuItem = CType(e.ClickedItem, ToolStripMenuItem)
                Dim strSelect() As String = Split(mi.Text & ":", ":")

                Dim lngSelect As Integer = Int(strSelect(0))

                ' Element 1 is the decrypted text prepared by ReadFcusData.
                strFocused = colFcusList(lngSelect)(1)

                ' Restarts the timer with a 1 ms interval so the text is applied almost at once,
                ' as in mnuWebFormInput_Click.
                tmrMain.Interval = 1
                tmrMain.Enabled = False
                tmrMain.Enabled = True

            End SyncLock

        Catch ex As System.Exception
            Call SystemError(strApp & "." & strFnc, ex)
        End Try

    End Sub

#End Region

#Region " フォーカス テキスト 編集 "

    ''' <summary>
    ''' フォーカス テキスト 編集
    ''' </summary>
    Private Sub mnuEditFocused_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditFocused.Click

        Dim strApp As String
        Dim strFnc As String

        Dim st As StackTrace = New StackTrace(False)
        strApp = st.GetFrame(0).GetMethod().ReflectedType.FullName
        strFnc = st.GetFrame(0).GetMethod().Name

        Try

            ' Same password gate as the other protected handlers, but this handler takes no
            ' SyncLock.
            blnPasswdOK = True
            If clsEnv.Fields.Password <> clsEnv.NONPASS Then
                blnPasswdSet = False
                frmPasswd.ShowDialog()
                If blnPasswdOK Then
                    If clsEnv.Fields.PasswdOne = True Then
                        clsEnv.PassCheckOk = True
                    End If
                End If
            End If

            If blnPasswdOK = False Then Exit Sub
            ' The focus list is re-read after the dialog closes, whatever happened in it.
            frmFocused.ShowDialog()
            Call ReadFcusData()

        Catch ex As System.Exception
            Call SystemError(strApp & "." & strFnc, ex)
        End Try

    End Sub

#End Region

#Region " システム終了 "

    ''' <summary>
    ''' システム終了
    ''' </summary>
    Private Sub mnuEnd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEnd.Click

        Dim strApp As String
        Dim strFnc As String

        Dim st As StackTrace = New StackTrace(False)
        strApp = st.GetFrame(0).GetMethod().ReflectedType.FullName
        strFnc = st.GetFrame(0).GetMethod().Name

        Try

            ' Closing raises FormClosed, which stops the main timer and removes the tray icon.
            Me.Close()

        Catch ex As System.Exception
            Call SystemError(strApp & "." & strFnc, ex)
        End Try

    End Sub

#End Region

#Region " ライセンスキー "

    ''' <summary>
    ''' ライセンスキー
    ''' </summary>
    Private Sub mnuLicense_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLicense.Click

        Dim strApp As String
        Dim strFnc As String

        Dim st As StackTrace = New StackTrace(False)
        strApp = st.GetFrame(0).GetMethod().ReflectedType.FullName
        strFnc = st.GetFrame(0).GetMethod().Name

        Try

            frmLicense.ShowDialog()

            ' Enables the same items and starts the same timer as tmrStart_Tick after a passing
            ' license check. Keep both lists in step when adding menu items.
            If blnLicenseOK Then
                If clsLicense.LicCheck() = True Then
                    mnuPassword.Enabled = True
                    mnuEditFocused.Enabled = True
                    mnuInputFocused.Enabled = True
                    mnuRenameTitle.Enabled = True
                    mnuDeleteTitle.Enabled = True
                    mnuOrderTitle.Enabled = True
                    mnuEditSavedData.Enabled = True
                    mnuAutoInputSite.Enabled = True
                    mnuWebFormInput.Enabled = True
                    mnuWebFormSave.Enabled = True
                    tmrMain.Interval = clsEnv.Fields.MainLoopTimer
                    tmrMain.Enabled = True
                End If
            End If

        Catch ex As System.Exception
            Call SystemError(strApp & "." & strFnc, ex)
        End Try

    End Sub

#End Region

#Region " パスワードロック "

    ''' <summary>
    ''' パスワード設定
    ''' </summary>
    Private Sub mnuPswLockEna_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPswLockEna.Click

        Dim strApp As String
        Dim strFnc As String

        Dim st As StackTrace = New StackTrace(False)
        strApp = st.GetFrame(0).GetMethod().ReflectedType.FullName
        strFnc = st.GetFrame(0).GetMethod().Name

        Try
            'パスワードロック変更 2010/04/03
            If clsEnv.Fields.Password <> clsEnv.NONPASS Then
                ' With a password set, frmPasswd first checks the current one and, if that passes,
                ' opens again in set mode. Without a password it opens in set mode only. The
                ' blnPasswdOK left by the last dialog decides below.
                blnPasswdSet = False
                frmPasswd.ShowDialog()
                If blnPasswdOK Then
                    blnPasswdSet = True
                    frmPasswd.ShowDialog()
                End If
            Else
                blnPasswdSet = True
                frmPasswd.ShowDialog()
            End If

            ' Check marks follow whether a password exists after the dialogs. If it is still
            ' NONPASS, the disabled state is shown instead.
            If blnPasswdOK Then

                ' PasswdOne ends False in both branches below.
                clsEnv.Fields.PasswdOne = False

                If clsEnv.Fields.Password <> clsEnv.NONPASS Then
                    mnuPswLockEna.Checked = True
                    mnuPswLockOne.Checked = False
                    mnuPswLockDis.Checked = False
                    clsEnv.Fields.PasswdOne = False
                Else
                    mnuPswLockEna.Checked = False
                    mnuPswLockOne.Checked = False
                    mnuPswLockDis.Checked = True
                    clsEnv.Fields.PasswdOne = False
                End If

            End If
            ' Settings are saved even when the dialog was cancelled; unchanged values are written
            ' back.
            Call clsEnv.serialize()
        Catch ex As System.Exception
            Call SystemError(strApp & "." & strFnc, ex)
        End Try

    End Sub

    ''' <summary>
    ''' パスワード設定
    ''' </summary>
    Private Sub mnuPswLockOne_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPswLockOne.Click

        Dim strApp As String
        Dim strFnc As String

        Dim st As StackTrace = New StackTrace(False)
        strApp = st.GetFrame(0).GetMethod().ReflectedType.FullName
        strFnc = st.GetFrame(0).GetMethod().Name

        Try
            'パスワードロック変更 2010/04/03
            If clsEnv.Fields.Password <> clsEnv.NONPASS Then
                blnPasswdSet = False
                frmPasswd.ShowDialog()
                If blnPasswdOK Then
                    blnPasswdSet = True
                    frmPasswd.ShowDialog()
                End If
            Else
                blnPasswdSet = True
                frmPasswd.ShowDialog()
            End If

            ' Same flow as mnuPswLockEna_Click, except that PasswdOne becomes True whenever a
            ' password exists afterwards.
            If blnPasswdOK Then

                If clsEnv.Fields.Password <> clsEnv.NONPASS Then
                    mnuPswLockEna.Checked = False
                    mnuPswLockOne.Checked = True
                    mnuPswLockDis.Checked = False
                    clsEnv.Fields.PasswdOne = True
                Else
                    mnuPswLockEna.Checked = False
                    mnuPswLockOne.Checked = False
                    mnuPswLockDis.Checked = True
                    clsEnv.Fields.PasswdOne = False
                End If

            End If
            ' Settings are saved whether or not anything changed.
            Call clsEnv.serialize()
        Catch ex As System.Exception
            Call SystemError(strApp & "." & strFnc, ex)
        End Try

    End Sub

    ''' <summary>
    ''' パスワード削除
    ''' </summary>
    Private Sub mnuPswLockDis_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPswLockDis.Click

        Dim strApp As String
        Dim strFnc As String

        Dim st As StackTrace = New StackTrace(False)
        strApp = st.GetFrame(0).GetMethod().ReflectedType.FullName
        strFnc = st.GetFrame(0).GetMethod().Name

        Try

            'パスワードロックのチェック
            If clsEnv.Fields.Password <> clsEnv.NONPASS Then
                ' The password is removed only after the current one is confirmed, and the change
                ' is saved at once.
                blnPasswdSet = False
                frmPasswd.ShowDialog()
                If blnPasswdOK Then
                    clsEnv.Fields.Password = clsEnv.NONPASS
                    Call clsEnv.serialize()
                End If
            End If

            ' Marks are recomputed from the resulting password. If the check failed and the
            ' password remains, mnuPswLockEna is marked. PasswdOne ends False in both cases.
            If clsEnv.Fields.Password <> clsEnv.NONPASS Then
                mnuPswLockEna.Checked = True
                mnuPswLockOne.Checked = False
                mnuPswLockDis.Checked = False
                clsEnv.Fields.PasswdOne = False
            Else
                mnuPswLockEna.Checked = False
                mnuPswLockOne.Checked = False
                mnuPswLockDis.Checked = True
                clsEnv.Fields.PasswdOne = False
            End If
            Call clsEnv.serialize()
        Catch ex As System.Exception
            Call SystemError(strApp & "." & strFnc, ex)
        End Try

    End Sub

#End Region

#Region " メインタイマー "

    ''' <summary>
    ''' メインタイマーブンキ（フォームへの入力処理）
    ''' </summary>
    Private Sub tmrMain_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrMain.Tick

        Dim strApp As String
        Dim strFnc As String

        Dim st As StackTrace = New StackTrace(False)
        strApp = st.GetFrame(0).GetMethod().ReflectedType.FullName
        strFnc = st.GetFrame(0).GetMethod().Name

        Try

            ' The timer is stopped while the work runs so ticks cannot pile up. The Finally starts
            ' it again even after an error.
            tmrMain.Enabled = False

            '---排他制御開始---ロックを獲得

            SyncLock LockObj

                ' SetWebFormValue gets the loaded sets, the pending mode and any pending focus
                ' text.
                SetWebFormValue(colSiteList, opeMode, strFocused)

                ' The pending mode and text are cleared after one use, so a menu request is
                ' applied once only.
                opeMode = 0
                strFocused = ""

            End SyncLock

        Catch ex As System.Exception
            Call SystemError(strApp & "." & strFnc, ex)
        Finally
            ' Restores the regular interval. This also undoes the 1 ms interval set by the menu
            ' handlers.
            tmrMain.Interval = clsEnv.Fields.MainLoopTimer
            tmrMain.Enabled = True
        End Try

    End Sub

#End Region

#Region " 初期処理 "

    ''' <summary>
    ''' 初期処理
    ''' </summary>
    Private Sub tmrInit_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrInit.Tick

        Dim strApp As String
        Dim strFnc As String

        Dim st As StackTrace = New StackTrace(False)
        strApp = st.GetFrame(0).GetMethod().ReflectedType.FullName
        strFnc = st.GetFrame(0).GetMethod().Name

        Try

            ' Switched off at once so the loading runs only one time.
            tmrInit.Enabled = False

            Dim dtDataSt As Long        'データ開始時間
            Dim dtDataEd As Long        '　　　　終了時間
            Dim dtDataDf As Long        'データオーバー時間

            ' DateTime ticks are 100 ns units, and dividing by TicksPerMillisecond (10,000)
            ' converts the load time to milliseconds.
            dtDataSt = Now.Ticks
            Call ReadFormData()
            Call ReadFcusData()
            dtDataEd = Now.Ticks

            ' Start-up processing waits about 2000 ms in total. Example: a 350 ms load gives a
            ' 1650 ms interval, while a 2500 ms load gives -500.
            dtDataDf = CLng(2000 - ((dtDataEd - dtDataSt) / TimeSpan.TicksPerMillisecond))

            ' A Timer interval must be at least 1, so any negative or zero remainder becomes 1 ms.
            If dtDataDf <= 0 Then dtDataDf = 1
            tmrStart.Interval = CInt(dtDataDf)
            tmrStart.Enabled = True

        Catch ex As System.Exception
            Call SystemError(strApp & "." & strFnc, ex)
        End Try

    End Sub

#End Region

#Region " 起動時処理 "

    ''' <summary>
    ''' 起動時処理（２秒後処理）
    ''' </summary>
    Private Sub tmrStart_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrStart.Tick

        Dim strApp As String
        Dim strFnc As String

        Dim st As StackTrace = New StackTrace(False)
        strApp = st.GetFrame(0).GetMethod().ReflectedType.FullName
        strFnc = st.GetFrame(0).GetMethod().Name

        Try

            'このタイマーは１回のみ

            tmrStart.Enabled = False

            ' A borderless, zero-sized form placed at -1,-1 keeps any window from showing before
            ' it is hidden at the end.
            Me.FormBorderStyle = FormBorderStyle.None
            Me.Width = 0
            Me.Height = 0
            Me.Left = -1
            Me.Top = -1
            ' On a failed license check, the error is logged and shown, then the license dialog is
            ' opened.
            If clsLicense.LicCheck() = False Then
                WriteTraceLog(strApp & "." & strFnc & "-----License Error-----", Nothing)
                MessageBox.Show("License Error..." & vbCrLf & vbCrLf & "Please Read ReadMe.txt.        ", clsMain.ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                frmLicense.ShowDialog()
            Else
                ' EvaWarning is only consulted when the license check passes.
                If clsLicense.EvaWarning = True Then
                    MessageBox.Show("まもなく評価期間が終了します。　　　　　　　" & vbCrLf & _
                                    "(An evaluation period is finished soon)", clsMain.ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            End If

            ' Checked again after the possible license dialog, so a key entered there takes effect
            ' at once. Without it the menu items keep their designer state and tmrMain is never
            ' started.
            If clsLicense.LicCheck() = True Then
                mnuPassword.Enabled = True
                mnuEditFocused.Enabled = True
                mnuInputFocused.Enabled = True
                mnuRenameTitle.Enabled = True
                mnuDeleteTitle.Enabled = True
                mnuOrderTitle.Enabled = True
                mnuEditSavedData.Enabled = True
                mnuAutoInputSite.Enabled = True
                mnuWebFormInput.Enabled = True
                mnuWebFormSave.Enabled = True
                tmrMain.Interval = clsEnv.Fields.MainLoopTimer
                tmrMain.Enabled = True
            End If
            ' The form is hidden, removed from the taskbar and minimised. Only the tray icon
            ' remains.
            Me.Hide()
            ShowInTaskbar = False
            WindowState = FormWindowState.Minimized

        Catch ex As System.Exception
            Call SystemError(strApp & "." & strFnc, ex)

        End Try

    End Sub

#End Region

#Region " システム エラー処理 "

    ''' <summary>
    ''' システムエラー処理
    ''' </summary>
    Private Sub SystemError(ByVal funcnm As String, ByVal ex As System.Exception)
        ' The short form always shows the message box as well as writing the log.
        SystemError(funcnm, ex, True)
    End Sub

    ''' <summary>
    ''' システムエラー処理
    ''' </summary>
    Private Sub SystemError(ByVal funcnm As String, ByVal ex As System.Exception, ByVal dsp As Boolean)

        ' Wrapped in a Try with an empty Catch, so a failure while logging or showing the message
        ' cannot throw again out of a handler's Catch block.
        Try
            '============================================================
            '    エラーメッセージの表示と、ログへの記録
            '============================================================
            '処理名と例外の内容をログに残す

            '２重障害時の対策
            Call WriteTraceLog(funcnm, ex)
            ' When dsp is False the error is only written to the trace log.
            If dsp Then
                Call MessageBox.Show("<System Error>" & vbCrLf & _
                                        funcnm & "  " & vbCrLf & vbCrLf & ex.Message, _
                                    clsMain.ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex2 As System.Exception

        End Try

    End Sub

#End Region

#Region " nicMain_Click、MenuInputWebForm_Click "

    ''' <summary>
    ''' nicMain_Click、MenuInputWebForm_Click
    ''' </summary>
    Private Sub nicMain_Click(ByVal sender As Object, ByVal e As MouseEventArgs) Handles nicMain.MouseClick

        Try

            ' A left click on the tray icon runs the same code as the fill-in menu item. That
            ' handler does not use the sender or args, so Nothing is passed.
            If e.Button = Windows.Forms.MouseButtons.Left Then

                mnuWebFormInput_Click(Nothing, Nothing)
            End If

        Catch ex As System.Exception
        End Try

    End Sub

#End Region

#Region " Web Page "

    Private Sub mnuWebPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuWebPage.Click

        Try
            Application.DoEvents()
            ' Process.Start with a web address opens it in the default browser. Any failure is
            ' ignored.
            System.Diagnostics.Process.Start("http://author-homepage.example/")
        Catch ex As System.Exception
        End Try

    End Sub

    Private Sub mnuVersion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuVersion.Click

        Try
            Application.DoEvents()

            ' Reads FileVersion, not the ProductVersion shown in the title bar.
            Dim fi As System.Diagnostics.FileVersionInfo = _
      System.Diagnostics.FileVersionInfo.GetVersionInfo( _
      System.Reflection.Assembly.GetExecutingAssembly().Location)
            MessageBox.Show(clsMain.ProgTitle & " Ver." & fi.FileVersion & vbCrLf & vbCrLf & _
                            "Copyright (C) 2010 RalroLin All Rights Reserved." & "   ", clsMain.ProgTitle)

        Catch ex As System.Exception
        End Try

    End Sub

#End Region

End Class
