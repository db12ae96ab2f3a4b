' Fills web forms in Internet Explorer windows from saved site records, and reads a page's fields
' so they can be saved. A caller runs SetWebFormValue repeatedly, and it decides which top-level
' windows to scan. For each Internet Explorer_Server child, EnumChildWindowsProc gets the
' IHTMLDocument2 through WM_HTML_GETOBJECT, matches the page against colSiteList by title, URL
' directory and authority, and passes the chosen site's records to SetWebFormAll, which walks the
' document and its frames through SetWebFormVal. Progress lives in module fields (intSetNum, slot
' 16 of each record, slot 15 of the site), so a form left half-filled by one call is continued on
' the next. GetWebFormValue goes the other way and turns the first visible IE frame's fields into
' records through GetWebFormAll.
Imports mshtml
Imports System.Runtime.InteropServices

Module modSetForm

    ''' <summary>
    ''' Standard Win32 message IDs for reading and setting a window's text. SendMessageA uses ANSI
    ''' buffers, which StripNulls and the title update handle as Shift-JIS.
    ''' </summary>
    Private Const WM_GETTEXT As Integer = &HD
    Private Const WM_SETTEXT As Integer = &HC
    ''' <summary>
    ''' Makes SendMessageTimeout give up at once when the target window's thread is hung, instead of
    ''' waiting out the timeout.
    ''' </summary>
    Private Const SMTO_ABORTIFHUNG As Integer = &H2
    ''' <summary>
    ''' Index passed to SetWindowLong to replace a window's owner. It makes the password and
    ''' selection dialogs owned by the IE window, so they appear with it.
    ''' </summary>
    Private Const GWL_HWNDPARENT As Integer = -8

    ''' <summary>
    ''' Site list from the last SetWebFormValue call. Each item is a Collection of String arrays,
    ''' one per form field. Item (1) also carries site-level slots: (0) title, (1) URL, (15) attempt
    ''' counter, and (18), which must be non-empty for automatic scans to consider the site.
    ''' </summary>
    Private colSiteList As Collection   'サイトリストのコレクション
    ''' <summary>
    ''' Records of the site currently being filled. SetWebFormVal matches elements against it and
    ''' uses slot (16) of each record as its per-round use count.
    ''' </summary>
    Private colFormVal As New Collection    'フォーム値のコレクション
    Private colIeList As New Collection 'IE表示対象のコレクション

    ''' <summary>
    ''' When True, EnumWindowsProc returns 0 and EnumWindows stops after the current window.
    ''' </summary>
    Private blnEndFlag As Boolean = False
    ''' <summary>
    ''' Top-level window of the child being examined. Dialogs are owned by it, and its title is read
    ''' and rewritten.
    ''' </summary>
    Private intWinHandle As Integer
    ''' <summary>
    ''' Number of distinct records applied in the current round; reaching colFormVal.Count ends the
    ''' round.
    ''' </summary>
    Private intSetNum As Integer = 0
    ''' <summary>
    ''' Directory URL for which the password was last accepted during automatic filling. While the
    ''' page directory stays the same, SetWebFormVal does not ask again.
    ''' </summary>
    Public strPswUrlBak As String = ""
    ''' <summary>
    ''' Same role for filling the focused element; it is cleared as soon as a scanned page's
    ''' directory differs.
    ''' </summary>
    Private strPswUrlBak2 As String = ""
    ''' <summary>
    ''' Password outcome for the current SetWebFormAll pass; it is reset to True before each pass.
    ''' </summary>
    Private blnPswOkFlg As Boolean = True
    ''' <summary>
    ''' Server window and site index chosen last time in frmSelect. While that site is still a
    ''' candidate for the same window, the menu is not shown again.
    ''' </summary>
    Private intSelHwnBak As Integer = 0
    Private intSelNoBak As Integer = 0
    ''' <summary>
    ''' Site index and server window of the current round; a change of either restarts the round
    ''' with intSetNum = 0.
    ''' </summary>
    Private intDoSetBak As Integer = 0
    Private intDoSetHwn As Integer = 0
    ''' <summary>
    ''' True for a manual request (mode 1). Windows already marked as filled are scanned again, and
    ''' sites with an empty slot (18) also become candidates.
    ''' </summary>
    Private blnManu As Boolean = False
    ''' <summary>
    ''' Text to put into the page's focused element. It is cleared once written, so it is applied at
    ''' most once.
    ''' </summary>
    Private strFocused As String = ""
    ''' <summary>
    ''' Countdown of scans of the foreground window's children when it is not the last IE window. It
    ''' is set to 10 or 5 on a foreground change, and to 10000 once an IE server child is found.
    ''' </summary>
    Private BefoIeDocCnt As Integer = 0
    ''' <summary>
    ''' Foreground window seen on the previous call; 0 forces a scan of all visible top-level
    ''' windows.
    ''' </summary>
    Private BefoForeHwnd As Integer = 0

    ''' <summary>
    ''' Top-level window whose IE server child was handled last; it is rescanned on every call while
    ''' it stays in the foreground.
    ''' </summary>
    Private LastIeHwnd As Integer = 0

    ''' <summary>
    ''' True while the tray text shows a progress suffix, so the text is reset only once when
    ''' filling completes.
    ''' </summary>
    Private blnBalloon As Boolean = False

    'Window関連 インポート
    Private Declare Function EnumWindows Lib "user32.dll" (ByVal lpEnumFunc As D_EnumWindowsProc, ByVal lParam As Integer) As Integer
    ''' <summary>
    ''' Callback shape for EnumWindows and EnumChildWindows: return nonzero to continue, 0 to stop.
    ''' Every EnumChildWindows call in this module passes the parent top-level handle as lParam.
    ''' </summary>
    Private Delegate Function D_EnumWindowsProc(ByVal hWnd As Integer, ByVal lParam As Integer) As Integer
    Private Declare Function EnumChildWindows Lib "user32.dll" (ByVal hwndParent As Integer, ByVal lpEnumFunc As D_EnumChildWindowsProc, ByVal lParam As Integer) As Integer
    Private Delegate Function D_EnumChildWindowsProc(ByVal hWnd As Integer, ByVal lParam As Integer) As Integer
    ''' <summary>
    ''' ANSI declarations with Integer handles. Class names and titles come back as byte buffers
    ''' that StripNulls decodes.
    ''' </summary>
    Private Declare Function GetClassName Lib "user32.dll" Alias "GetClassNameA" (ByVal hWnd As Integer, ByVal lpClassName As Byte(), ByVal nMaxCount As Integer) As Integer
    Private Declare Function RegisterWindowMessage Lib "user32.dll" Alias "RegisterWindowMessageA" (ByVal lpString As String) As Integer
    ''' <summary>
    ''' Turns the LRESULT returned for WM_HTML_GETOBJECT into a COM object of the interface named by
    ''' riid.
    ''' </summary>
    Private Declare Function ObjectFromLresult Lib "oleacc.dll" (ByVal lResult As Integer, ByRef riid As System.Guid, ByVal wParam As Integer, <MarshalAsAttribute(UnmanagedType.Interface), Out()> ByRef ppvObject As Object) As Integer
    Private Declare Function SendMessageTimeout Lib "user32.dll" Alias "SendMessageTimeoutA" (ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer, ByVal fuFlags As Integer, ByVal uTimeout As Integer, ByRef lpdwResult As Integer) As Integer
    Private Declare Function SendMessage Lib "user32.dll" Alias "SendMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Byte()) As Integer
    Private Declare Function IsWindowVisible Lib "user32.dll" (ByVal hwnd As Integer) As Integer
    Private Declare Function SetWindowLong Lib "user32.dll" Alias "SetWindowLongA" (ByVal hWnd As Integer, ByVal nIndex As Integer, ByVal dwNewLong As Integer) As Integer
    Private Declare Function SetForegroundWindow Lib "user32.dll" (ByVal hwnd As Integer) As Integer
    Private Declare Function GetForegroundWindow Lib "user32.dll" () As Integer
    Private Declare Function FindWindowEx Lib "user32.dll" Alias "FindWindowExA" (ByVal hwndParent As Integer, ByVal hwndChildAfter As Integer, ByVal lpszClass As String, ByVal lpszWindow As String) As Integer

    ''' <summary>
    ''' Entry point for one fill pass. mode 1 is manual, mode 2 forces a scan of all windows, and a
    ''' non-empty fstr is written into the focused element instead of matching sites. Otherwise only
    ''' the foreground window is scanned, and only while it is the last IE window, has just changed,
    ''' or BefoIeDocCnt is above zero.
    ''' </summary>
    Public Sub SetWebFormValue(ByVal col As Collection, ByVal mode As Integer, ByVal fstr As String)

        Dim strModule As String
        Dim strProc As String
        ' Frame 0 is this method, so strModule and strProc name it in the error log; the other
        ' routines repeat this pattern.
        Dim Stack As New StackTrace(False)
        strModule = Stack.GetFrame(0).GetMethod().ReflectedType.FullName
        strProc = Stack.GetFrame(0).GetMethod().Name

        Try

            'サイトリスト コレクション
            colSiteList = col

            'サイトリストが０なら終了
            If colSiteList.Count <= 0 Then Exit Sub

            blnManu = False
            If mode = 1 Then
                blnManu = True
            End If
            ' Clearing BefoForeHwnd sends this call down the full EnumWindows path;
            ' EnumWindowsProc sets it again.
            If mode = 2 Then
                BefoForeHwnd = 0
            End If

            strFocused = fstr

            'フレームが更新されている場合すべて
            If BefoForeHwnd = 0 Or blnManu Or Not strFocused = "" Then

                ' Full scan: EnumWindowsProc walks the children of every visible top-level window.
                EnumWindows(AddressOf EnumWindowsProc, 0)

            Else
                ' GetForegroundWindow returns 0 when no window is active, and then nothing is
                ' scanned.
                Dim intFrmHwn As Integer = GetForegroundWindow()
                If Not intFrmHwn = 0 Then
                    If Not BefoForeHwnd = intFrmHwn Then
                        ' Foreground changed: it is scanned on the next 10 calls if no IE window
                        ' has been handled yet, and on 5 otherwise. Example with LastIeHwnd set:
                        ' the change sets 5, and the following calls scan while the count passes
                        ' 5, 4, 3, 2, 1, so there are five scans before it rests at 0.
                        If LastIeHwnd = 0 Then
                            BefoIeDocCnt = 10
                        Else
                            BefoIeDocCnt = 5
                        End If
                    End If
                    ' The last IE window is rescanned on every call. Because finding an IE server
                    ' child sets BefoIeDocCnt to 10000, the countdown then hardly limits further
                    ' scans of the foreground window.
                    If LastIeHwnd = intFrmHwn Or Not BefoForeHwnd = intFrmHwn Or BefoIeDocCnt > 0 Then
                        BefoForeHwnd = intFrmHwn
                        BefoIeDocCnt = BefoIeDocCnt - 1
                        'フレームのEnumChildWindowsを呼び出す
                        EnumChildWindows(intFrmHwn, AddressOf EnumChildWindowsProc, intFrmHwn)
                    End If
                End If
            End If

        Catch ex As Exception
            SystemError(strModule & "." & strProc, ex, False)
        End Try

    End Sub


    ''' <summary>
    ''' EnumWindows callback. Each visible top-level window becomes BefoForeHwnd and has its
    ''' children scanned with its own handle as lParam. It returns 1 to continue, even after an
    ''' exception, which is logged without a message box.
    ''' </summary>
    Public Function EnumWindowsProc(ByVal hWnd As Integer, ByVal lParam As Integer) As Integer

        Dim strModule As String
        Dim strProc As String
        Dim Stack As New StackTrace(False)
        strModule = Stack.GetFrame(0).GetMethod().ReflectedType.FullName
        strProc = Stack.GetFrame(0).GetMethod().Name

        Try

            If Not IsWindowVisible(hWnd) = 0 Then
                BefoForeHwnd = hWnd
                'フレームのEnumChildWindowsを呼び出す
                EnumChildWindows(hWnd, AddressOf EnumChildWindowsProc, hWnd)
                If blnEndFlag Then Return 0
            End If

        Catch ex As Exception
            SystemError(strModule & "." & strProc, ex, False)
        End Try
        Return 1

    End Function
    ''' <summary>
    ''' Per-child callback that does the real work for one IE document. It identifies the server
    ''' window, reads the top window's title to find the fill marker, and obtains the document. It
    ''' then either writes strFocused into the focused element or matches and fills a registered
    ''' site. It returns 0 after handling a server child, so that window's remaining children are
    ''' skipped, and 1 to keep enumerating.
    ''' </summary>
    Private Function EnumChildWindowsProc(ByVal hWnd As Integer, ByVal lParam As Integer) As Integer

        Dim strModule As String
        Dim strProc As String
        Dim Stack As New StackTrace(False)
        strModule = Stack.GetFrame(0).GetMethod().ReflectedType.FullName
        strProc = Stack.GetFrame(0).GetMethod().Name

        Try

            'IE か
            Dim Byt(255) As Byte
            Dim strIeFrm As String = ""
            ' lParam is the top-level window passed by the caller; dialogs and title messages go
            ' to it.
            intWinHandle = lParam
            ' ウィンドウのクラスとタイトルを取得し比較
            GetClassName(hWnd, Byt, 255)
            strIeFrm = StripNulls(Byt)
            ' Only the Internet Explorer_Server child hosts the document; the class comparison
            ' ignores case.
            If strIeFrm.ToLower = "internet explorer_server" Then
                GetClassName(lParam, Byt, 255)
                strIeFrm = StripNulls(Byt)
                ' The top-level window's class is checked against clsEnv.Fields.IeFrame. A
                ' mismatch with an entry returns 1, so this child is ignored and enumeration goes
                ' on.
                For ii As Integer = 0 To clsEnv.Fields.IeFrame.Length - 1
                    If Not strIeFrm = clsEnv.Fields.IeFrame(ii) Then Return 1
                Next ii

                ' Keeps the foreground-window scan active on later calls once an IE document has
                ' been found.
                BefoIeDocCnt = 10000


                Dim spDoc As IHTMLDocument2 = Nothing
                Dim blnIeRed As Boolean

                'タイトル読み込み

                Dim bytTtl(1023) As Byte
                Dim strTtl As String
                Dim intTtlPst As Integer

                ' Passing 1023 as the length for WM_GETTEXT keeps the last byte of the 1024-byte
                ' buffer free for the terminating null.
                SendMessage(intWinHandle, WM_GETTEXT, bytTtl.Length - 1, bytTtl)
                strTtl = StripNulls(bytTtl)
                blnIeRed = False
                ' The title contains IeAddTitle when this window was completely filled earlier
                ' (see the title update further down).
                intTtlPst = strTtl.LastIndexOf(clsMain.IeAddTitle)
                If intTtlPst >= 0 Then
                    blnIeRed = True
                End If


                ' Automatic scans skip a marked window; manual requests and focused-text requests
                ' still handle it.
                If blnManu = True Or Not strFocused = "" Or Not blnIeRed Then

                    Try

                        'ob_WM_HTML_GETOBJECTメッセージを送る
                        Dim lngResult As Integer
                        Dim ob_WM_HTML_GETOBJECT As Integer
                        ' This registered message makes the server window return its document as
                        ' an LRESULT. The 1000 ms timeout and SMTO_ABORTIFHUNG keep a busy page
                        ' from blocking the scan. lngResult stays 0 if nothing comes back.
                        ob_WM_HTML_GETOBJECT = RegisterWindowMessage("WM_HTML_GETOBJECT")
                        SendMessageTimeout(hWnd, ob_WM_HTML_GETOBJECT, 0, 0, SMTO_ABORTIFHUNG, 1000, lngResult)
                        If lngResult <> 0 Then
                            ' Wraps the LRESULT as the page document; spDoc stays Nothing if this
                            ' fails.
                            ObjectFromLresult(lngResult, New System.Guid("626FC520-A41E-11CF-A731-00A0C9082637"), 0, spDoc)

                            'フレームのHTMLオブジェクト取得
                            Dim strFrmUrl As String = ""
                            Dim strFrmTtl As String = ""
                            Dim strFrmUrlDir As String = ""
                            ' Makes up to 10 attempts to read the URL and title, sleeping 100 ms
                            ' after each failure, so a page that is still loading is retried for
                            ' about a second. With spDoc Nothing, the loop simply runs through.
                            For j As Integer = 1 To 10
                                Try
                                    If Not spDoc Is Nothing Then
                                        strFrmUrl = spDoc.url.ToString
                                        Dim strFrmUrlLow As String = strFrmUrl.ToLower
                                        ' Only URLs starting with one of these schemes are
                                        ' handled. Any other document ends this child with 1, and
                                        ' enumeration moves to the next child.
                                        If Not strFrmUrlLow.IndexOf("ftp:") = 0 And Not strFrmUrlLow.IndexOf("http:") = 0 And Not strFrmUrlLow.IndexOf("https:") = 0 And Not strFrmUrlLow.IndexOf("about:") = 0 And Not strFrmUrlLow.IndexOf("file:") = 0 And Not strFrmUrlLow.IndexOf("gopher:") = 0 And Not strFrmUrlLow.IndexOf("news:") = 0 Then
                                            Return 1
                                        End If
                                        strFrmUrl = strFrmUrl.Replace("\", "/")
                                        strFrmUrlDir = strFrmUrl
                                        Dim intFrmUrlDir As Integer = strFrmUrlDir.IndexOf("?")
                                        If intFrmUrlDir > 0 Then
                                            strFrmUrlDir = strFrmUrlDir.Substring(0, intFrmUrlDir)
                                        End If
                                        intFrmUrlDir = strFrmUrlDir.LastIndexOf("/")
                                        If intFrmUrlDir > 0 Then
                                            strFrmUrlDir = strFrmUrlDir.Substring(0, intFrmUrlDir + 1)
                                        End If
                                        ' Moving to another directory forgets the focused-text
                                        ' password acceptance, so the dialog can appear again for
                                        ' the new directory.
                                        If strPswUrlBak2 <> strFrmUrlDir Then strPswUrlBak2 = ""
                                        strFrmTtl = spDoc.title.ToString
                                        ' Untitled pages are identified by their directory, the
                                        ' same way GetWebFormValue saves them.
                                        If strFrmTtl = "" Then strFrmTtl = strFrmUrlDir

                                        Exit For
                                    End If
                                Catch ex As Exception
                                    SystemError(strModule & "." & strProc & "#1", ex, False)
                                    Threading.Thread.Sleep(100)
                                End Try

                            Next j

                            If Not spDoc Is Nothing Then
                                '*******************************************************************************************

                                'フォーカスが変更されている場合
                                If Not strFocused = "" Then
                                    Try
                                        Dim objComm As Object = spDoc.activeElement
                                        ' Read-only or disabled fields are refused, and so are
                                        ' inputs other than text or password. Other tags stay
                                        ' enabled.
                                        Dim blnEnb As Boolean = True
                                        Dim stTagName As String = objComm.tagName.ToLower
                                        If stTagName = "input" Then
                                            If objComm.readOnly Or objComm.disabled Then
                                                blnEnb = False
                                            End If
                                            If Not objComm.type.ToLower = "text" And Not objComm.type.ToLower = "password" Then
                                                blnEnb = False
                                            End If
                                        ElseIf stTagName = "textarea" Then
                                            If objComm.readOnly Or objComm.disabled Then
                                                blnEnb = False
                                            End If
                                        ElseIf stTagName = "select" Then
                                            If objComm.disabled Then
                                                blnEnb = False
                                            End If
                                        End If
                                        If blnEnb Then
                                            Dim blnPswOk As Boolean = True
                                            ' The password is asked only when one is configured,
                                            ' it has not yet been accepted for the session, and
                                            ' this directory has not been accepted here. The
                                            ' dialog is shown modally and owned by the IE window.
                                            If Not clsEnv.Fields.Password = clsEnv.NONPASS Then
                                                If clsEnv.PassCheckOk = False Then
                                                    If Not strFrmUrlDir = strPswUrlBak2 Then
                                                        frmMain.blnPasswdOK = False
                                                        frmMain.blnPasswdSet = False
                                                        SetForegroundWindow(intWinHandle)
                                                        SetWindowLong(frmPasswd.Handle, GWL_HWNDPARENT, intWinHandle)
                                                        frmPasswd.ShowDialog()
                                                        If frmMain.blnPasswdOK = False Then
                                                            blnPswOk = False
                                                        Else
                                                            strPswUrlBak2 = strFrmUrlDir
                                                            ' With PasswdOne set, one accepted password covers
                                                            ' every later page.
                                                            If clsEnv.Fields.PasswdOne Then clsEnv.PassCheckOk = True
                                                        End If
                                                    End If
                                                End If
                                            End If

                                            ' On refusal strFocused is kept, so a later call tries
                                            ' again. While strFocused is non-empty, every call
                                            ' does a full scan.
                                            If blnPswOk Then
                                                objComm.value = strFocused
                                                strFocused = ""
                                                SetForegroundWindow(intWinHandle)
                                            End If
                                        End If
                                    Catch ex As Exception
                                        SystemError(strModule & "." & strProc & "#2", ex, False)
                                    End Try
                                    ' Leaves the outer Try and goes straight to the document
                                    ' cleanup below.
                                    Exit Try
                                End If

                                '*******************************************************************************************
                                '登録サイトチェック

                                '該当するURLと適用する設定（sys)の選択
                                Dim intSystm As Integer = 0
                                Dim colSysDat As New Collection
                                For i As Integer = 1 To colSiteList.Count
                                    If strFrmTtl = colSiteList(i)(1)(0) Then
                                        Dim strMtcUrl As String = colSiteList(i)(1)(1)

                                        Dim intFrmUrlDir As Integer = strMtcUrl.IndexOf("?")
                                        If intFrmUrlDir > 0 Then
                                            strMtcUrl = strMtcUrl.Substring(0, intFrmUrlDir)
                                        End If
                                        intFrmUrlDir = strMtcUrl.LastIndexOf("/")
                                        If intFrmUrlDir > 0 Then
                                            strMtcUrl = strMtcUrl.Substring(0, intFrmUrlDir + 1)
                                        End If

                                        ' IsSameAuthority compares against the stored full URL,
                                        ' not its directory, so scheme, host and port must also
                                        ' agree.
                                        If ((strFrmUrl.IndexOf(strMtcUrl) = 0) Or (strMtcUrl.IndexOf(strFrmUrl) = 0)) AndAlso IsSameAuthority(strFrmUrl, colSiteList(i)(1)(1)) Then
                                            ' Manual mode accepts every match; automatic mode
                                            ' accepts only sites whose slot (18) is non-empty.
                                            ' Indices are kept as strings.
                                            If blnManu Then
                                                colSysDat.Add("" & i)
                                            Else
                                                If Not colSiteList(i)(1)(18) = "" Then
                                                    colSysDat.Add("" & i)
                                                End If
                                            End If
                                        End If

                                    End If
                                Next i
                                '適用するサイトが複数の場合の処理
                                If colSysDat.Count >= 1 Then

                                    Dim blnWebOk As Boolean = False

                                    ' With several candidates, the site picked last time for this
                                    ' server window is reused if it is still a candidate;
                                    ' otherwise frmSelect asks. Manual mode clears intSelHwnBak
                                    ' first, so the menu always appears.
                                    If colSysDat.Count > 1 Then


                                        If blnManu Then
                                            intSelHwnBak = 0
                                        End If

                                        Dim blnNewHndl As Boolean = False
                                        If Not intSelHwnBak = hWnd Then
                                            'ウインドウハンドルが前回と異なる=>メニュー表示
                                            blnNewHndl = True
                                        Else
                                            Dim i As Integer
                                            For i = 1 To colSysDat.Count
                                                If Int(colSysDat(i)) = intSelNoBak Then
                                                    'メニュー表示
                                                    intSystm = intSelNoBak
                                                    Exit For
                                                End If
                                            Next i
                                            ' The For loop ends with i = Count + 1 only when the
                                            ' previous choice was not found among the candidates.
                                            If i > colSysDat.Count Then
                                                blnNewHndl = True
                                            End If
                                        End If
                                        If blnNewHndl Then
                                            ' frmSelect reads the candidates from
                                            ' frmMain.colSelectDat and returns the chosen site
                                            ' index in frmMain.intSelectDat. If that stays 0
                                            ' nothing is filled, and since 0 never matches a
                                            ' candidate, the menu returns on the next scan of this
                                            ' window.
                                            frmMain.colSelectDat = colSysDat
                                            frmMain.intSelectDat = 0
                                            SetForegroundWindow(intWinHandle)
                                            SetWindowLong(frmSelect.Handle, GWL_HWNDPARENT, intWinHandle)
                                            frmSelect.ShowDialog()
                                            intSystm = frmMain.intSelectDat
                                            intSelNoBak = intSystm
                                            intSelHwnBak = hWnd
                                        End If
                                    Else    '該当するシステムが1つの場合
                                        ' A single candidate is used directly, with no menu.
                                        intSystm = Int(colSysDat(1))
                                    End If

                                    If intSystm >= 1 Then

                                        '適用するシステムが異なる場合
                                        If Not intDoSetBak = intSystm Or Not intDoSetHwn = hWnd Then
                                            intSetNum = 0
                                        End If
                                        intDoSetBak = intSystm
                                        intDoSetHwn = hWnd

                                        '使用するフォームの設定値のコレクションをセット
                                        colFormVal = colSiteList(intSystm)

                                        ' Slot (16) markers are cleared only at the start of a
                                        ' round, so records already applied on earlier calls of
                                        ' the same round are not written again.
                                        If intSetNum = 0 Then
                                            For ii As Integer = 1 To colFormVal.Count
                                                colFormVal(ii)(16) = ""
                                            Next ii
                                        End If

                                        blnPswOkFlg = True
                                        ' blnPswOkFlg is reset first, so a refused password only
                                        ' blocks writing during this pass.
                                        Call SetWebFormAll(strFrmUrl, strFrmUrlDir, strFrmTtl, spDoc)

                                        'フォーム入力回数をカウントする
                                        If intSetNum < colFormVal.Count Then
                                            colSiteList(intSystm)(1)(15) = Val(colSiteList(intSystm)(1)(15)) + 1
                                            Dim strBaloon As String
                                            If Val(colSiteList(intSystm)(1)(15)) >= 3 Then
                                                strBaloon = "(During web automatic input..." & colSiteList(intSystm)(1)(15) & ") "
                                                frmMain.nicMain.Text = clsMain.ProgTitle & strBaloon
                                                blnBalloon = True
                                            End If
                                            If Val(colSiteList(intSystm)(1)(15)) >= 30000 / clsEnv.Fields.MainLoopTimer Then
                                                blnWebOk = True
                                                strBaloon = "(A web page may be changed...)"
                                                frmMain.nicMain.Text = clsMain.ProgTitle & strBaloon
                                                blnBalloon = True
                                                WriteTraceLog(strModule & "-----A web page may be changed:" & strFrmUrl, Nothing)
                                            End If
                                        Else
                                            ' Every record has been applied: the round is complete
                                            ' and any progress text is removed.
                                            blnWebOk = True
                                            If blnBalloon Then
                                                blnBalloon = False
                                                frmMain.nicMain.Text = clsMain.ProgTitle
                                            End If
                                        End If

                                    End If
                                    ' Whether completed or abandoned, the next scan starts a new
                                    ' round and the attempt counter is emptied.
                                    If blnWebOk Then
                                        intSetNum = 0
                                        colSiteList(intSystm)(1)(15) = ""
                                    End If

                                    'ウインドウタイトルの更新（IE）
                                    If blnIeRed = False And blnWebOk Then
                                        strTtl = StripNulls(bytTtl) & clsMain.IeAddTitle
                                        bytTtl = System.Text.Encoding.GetEncoding("SHIFT-JIS").GetBytes(strTtl & vbNullChar)
                                        SendMessage(intWinHandle, WM_SETTEXT, Nothing, bytTtl)
                                    End If
                                End If
                            End If
                        End If

                    Catch ex As Exception
                        SystemError(strModule & "." & strProc & "#3", ex, False)
                    End Try

                End If

                ' Releases the document and records this top window as LastIeHwnd, whether or not
                ' anything was filled. Returning 0 stops the scan of this window's remaining
                ' children.
                If Not spDoc Is Nothing Then
                    spDoc.close()
                End If
                spDoc = Nothing

                LastIeHwnd = lParam

                Return 0
            End If

        Catch ex As Exception
            SystemError(strModule & "." & strProc & "#4", ex, False)
        End Try
        Return 1

    End Function

    ''' <summary>
    ''' Document found by GetWebFormValue's enumeration. Once it is set, both save callbacks return
    ''' 0 and the enumerations stop.
    ''' </summary>
    Private spSaveDoc As IHTMLDocument2

    ''' <summary>
    ''' Reads the front IE page (the first visible IeFrame window, in EnumWindows order, whose
    ''' Internet Explorer_Server child gives its document) and its frames: one String(19) for each
    ''' input (but hidden, image, button, submit and reset), textarea and select, in the layout
    ''' that SetWebFormVal and frmMain.ReadFormData read. No page gives an empty collection.
    ''' </summary>
    Public Function GetWebFormValue() As Collection

        Dim strModule As String
        Dim strProc As String
        Dim Stack As New StackTrace(False)
        strModule = Stack.GetFrame(0).GetMethod().ReflectedType.FullName
        strProc = Stack.GetFrame(0).GetMethod().Name

        Dim colList As New Collection
        Try
            ' Cleared first so that a document left from an earlier call is not read again.
            spSaveDoc = Nothing
            EnumWindows(AddressOf EnumSaveWindowsProc, 0)
            If spSaveDoc Is Nothing Then Return colList

            Dim strUrl As String = spSaveDoc.url.ToString
            Dim strTtl As String = spSaveDoc.title.ToString
            ' An untitled page is saved under its directory URL, as EnumChildWindowsProc matches it.
            If strTtl = "" Then
                strTtl = strUrl.Replace("\", "/")
                If strTtl.IndexOf("?") > 0 Then strTtl = strTtl.Substring(0, strTtl.IndexOf("?"))
                If strTtl.LastIndexOf("/") > 0 Then strTtl = strTtl.Substring(0, strTtl.LastIndexOf("/") + 1)
            End If
            ' All records from one read share this timestamp in slot (19).
            Call GetWebFormAll(colList, spSaveDoc, strUrl, strTtl, Now.ToString("yyyyMMddHHmmss"))
            spSaveDoc.close()
            spSaveDoc = Nothing
        Catch ex As Exception
            SystemError(strModule & "." & strProc, ex, False)
        End Try
        Return colList

    End Function

    ''' <summary>
    ''' EnumWindows callback for saving. Only visible windows whose class appears in IeFrame
    ''' (compared with exact case) are searched. It returns 0 once a document is found, so the first
    ''' such window in enumeration order is used.
    ''' </summary>
    Private Function EnumSaveWindowsProc(ByVal hWnd As Integer, ByVal lParam As Integer) As Integer

        Dim Byt(255) As Byte
        GetClassName(hWnd, Byt, 255)
        If Not IsWindowVisible(hWnd) = 0 AndAlso Array.IndexOf(clsEnv.Fields.IeFrame, StripNulls(Byt)) >= 0 Then
            EnumChildWindows(hWnd, AddressOf EnumSaveChildProc, hWnd)
        End If
        Return If(spSaveDoc Is Nothing, 1, 0)

    End Function

    ''' <summary>
    ''' Child callback: the first Internet Explorer_Server child that answers WM_HTML_GETOBJECT
    ''' within 1000 ms supplies spSaveDoc.
    ''' </summary>
    Private Function EnumSaveChildProc(ByVal hWnd As Integer, ByVal lParam As Integer) As Integer

        Dim Byt(255) As Byte
        Dim lngResult As Integer
        GetClassName(hWnd, Byt, 255)
        If StripNulls(Byt).ToLower = "internet explorer_server" Then
            SendMessageTimeout(hWnd, RegisterWindowMessage("WM_HTML_GETOBJECT"), 0, 0, SMTO_ABORTIFHUNG, 1000, lngResult)
            If lngResult <> 0 Then
                ObjectFromLresult(lngResult, New System.Guid("626FC520-A41E-11CF-A731-00A0C9082637"), 0, spSaveDoc)
            End If
        End If
        Return If(spSaveDoc Is Nothing, 1, 0)

    End Function

    ''' <summary>
    ''' Adds the fields of spDoc, then of its frames, all under the top page's title and URL.
    ''' </summary>
    Private Sub GetWebFormAll(ByVal colList As Collection, ByVal spDoc As IHTMLDocument2, ByVal strUrl As String, _
        ByVal strTtl As String, ByVal strTime As String)

        ' Elements are late-bound Objects, and readOnly and disabled are not checked here, so
        ' locked fields are saved too.
        For intHtml As Integer = 0 To spDoc.all.length - 1
            Dim spElem As Object = spDoc.all.item(intHtml)
            Dim stTagName As String = spElem.tagName.ToString.ToLower
            Dim strType As String = ""
            If stTagName = "input" Then strType = spElem.type.ToString.ToLower
            If (stTagName = "input" AndAlso Array.IndexOf(New String() {"hidden", "image", "button", "submit", "reset"}, strType) < 0) _
                Or stTagName = "textarea" Or stTagName = "select" Then
                ' Holds twenty slots (0 to 19); slots not set here stay Nothing. Form and field
                ' names fall back to the id when the name is empty.
                Dim param(19) As String
                Dim frmForm As Object = spElem.form
                param(0) = strTtl
                param(1) = strUrl
                If Not frmForm Is Nothing Then param(2) = If(frmForm.name = "", frmForm.id, frmForm.name)
                param(3) = stTagName
                param(4) = strType
                param(5) = If(spElem.name = "", spElem.id, spElem.name)
                param(6) = spElem.value
                ' Slot (7) gets the checked state only for radio and checkbox inputs;
                ' SetWebFormVal compares it with False when restoring.
                If strType = "radio" Or strType = "checkbox" Then param(7) = spElem.checked
                param(10) = strTtl
                param(19) = strTime
                colList.Add(param)
            End If
        Next intHtml

        ' Frames are read recursively. A frame whose document cannot be reached throws and is
        ' skipped.
        Dim objFrame As Object = spDoc.frames
        For j As Integer = 0 To objFrame.length - 1
            Try
                Call GetWebFormAll(colList, objFrame.item(j).document, strUrl, strTtl, strTime)
            Catch ex As Exception
                '何もしない
            End Try
        Next j

    End Sub

    ''' <summary>
    ''' Applies colFormVal to one document and, while records remain, to its frames; all of them
    ''' share intSetNum. strBak is the page directory used to remember password acceptance.
    ''' </summary>
    Private Sub SetWebFormAll(ByVal strUrl As String, ByVal strBak As String, ByVal strTtl As String, _
        ByVal spDoc As IHTMLDocument2)

        Dim strModule As String
        Dim strProc As String
        Dim Stack As New StackTrace(False)
        strModule = Stack.GetFrame(0).GetMethod().ReflectedType.FullName
        strProc = Stack.GetFrame(0).GetMethod().Name

        Try

            ' The first pass requires the form name to match. The second pass runs only if records
            ' remain and ignores the form name. Example: a record saved under form 'login' still
            ' fills a field whose form was renamed, as long as tag, type and name agree.
            Call SetWebFormVal(strUrl, strBak, strTtl, spDoc, True)
            If intSetNum < colFormVal.Count Then
                Call SetWebFormVal(strUrl, strBak, strTtl, spDoc, False)
            End If

            'フレーム数を取得
            If intSetNum < colFormVal.Count Then
                Dim objFrame As Object = spDoc.frames
                Dim intFrmLen As Integer = objFrame.length
                For j As Integer = 0 To intFrmLen - 1
                    Try
                        Call SetWebFormAll(strUrl, strBak, strTtl, objFrame.item(j).document)
                    Catch ex As Exception
                        '何もしない
                    End Try
                Next j
            End If

        Catch ex As Exception
            SystemError(strModule & "." & strProc & "#2", ex, False)
        End Try

    End Sub

    ''' <summary>
    ''' Walks every element of one document and builds a key for each fillable one: form name or id,
    ''' tag, type, and name or id. It then applies the first record with the same key that has not
    ''' yet been used in this round. When blnFrm is False, the form name is left out of the key.
    ''' </summary>
    Private Sub SetWebFormVal(ByVal strUrl As String, ByVal strBak As String, ByVal strTtl As String, _
        ByVal spDoc As IHTMLDocument2, ByVal blnFrm As Boolean)

        Try

            Dim blnEnb As Boolean
            Dim intHtml As Integer
            Dim spElem As IHTMLElement
            Dim spInput As HTMLInputElement
            Dim spSelect As HTMLSelectElement
            Dim spArea As HTMLTextAreaElement
            Dim strFrmName As String
            Dim strTagName As String
            Dim stTagName As String
            Dim strType As String
            Dim strName As String
            Dim strValue As String
            Dim strCheck As String

            For intHtml = 0 To spDoc.all.length - 1
                spElem = spDoc.all.item(intHtml)
                If Not spElem Is Nothing Then

                    spInput = Nothing
                    spArea = Nothing
                    spSelect = Nothing
                    strFrmName = ""
                    strTagName = ""
                    strType = ""
                    strName = ""
                    strValue = ""
                    strCheck = ""
                    blnEnb = True
                    stTagName = spElem.tagName.ToString.ToLower
                    If stTagName = "input" Then
                        ' Implicit casts from IHTMLElement; the tag name decides which interface
                        ' applies.
                        spInput = spElem
                        Dim frmForm As HTMLFormElement = spInput.form
                        If Not frmForm Is Nothing Then
                            strFrmName = frmForm.name
                            If strFrmName = "" Then
                                If Not frmForm.id = "" Then
                                    strFrmName = frmForm.id
                                End If
                            End If
                        End If
                        ' readOnly and disabled are read before the type filter. For excluded
                        ' types strTagName stays empty, and the element is ignored.
                        If spInput.readOnly Or spInput.disabled Then blnEnb = False
                        Dim strTypeDmy As String = spInput.type.ToString.ToLower
                        If Not strTypeDmy = "hidden" And Not strTypeDmy = "image" And Not strTypeDmy = "button" And Not strTypeDmy = "submit" And Not strTypeDmy = "reset" Then
                            strTagName = stTagName
                            strType = strTypeDmy
                            strName = spInput.name
                            If strName = "" Then
                                If Not spInput.id = "" Then
                                    strName = spInput.id
                                End If
                            End If
                            strValue = spInput.value
                            If strType = "radio" Or strType = "checkbox" Then
                                ' The Boolean becomes 'True' or 'False', so strCheck is non-empty
                                ' exactly for radio and checkbox inputs, which selects the check
                                ' branch below.
                                strCheck = spInput.checked
                            End If
                        End If

                    ElseIf stTagName = "textarea" Then
                        spArea = spElem
                        Dim frmForm As HTMLFormElement = spArea.form
                        If Not frmForm Is Nothing Then
                            strFrmName = frmForm.name
                            If strFrmName = "" Then
                                If Not frmForm.id = "" Then
                                    strFrmName = frmForm.id
                                End If
                            End If
                        End If
                        If spArea.readOnly Or spArea.disabled Then blnEnb = False
                        strTagName = stTagName
                        strName = spArea.name
                        If strName = "" Then
                            If Not spArea.id = "" Then
                                strName = spArea.id
                            End If
                        End If
                        strValue = spArea.value

                    ElseIf stTagName = "select" Then
                        spSelect = spElem
                        Dim frmForm As HTMLFormElement = spSelect.form
                        If Not frmForm Is Nothing Then
                            strFrmName = frmForm.name
                            If strFrmName = "" Then
                                If Not frmForm.id = "" Then
                                    strFrmName = frmForm.id
                                End If
                            End If
                        End If
                        If spSelect.disabled Then blnEnb = False
                        strTagName = stTagName
                        strName = spSelect.name
                        If strName = "" Then
                            If Not spSelect.id = "" Then
                                strName = spSelect.id
                            End If
                        End If
                        strValue = spSelect.value
                    End If

                    If Not strTagName = "" Then
                        For i As Integer = 1 To colFormVal.Count
                            ' A key match whose slot (16) is already set falls through to the next
                            ' record. Repeated names, such as a radio group, therefore take
                            ' successive records in order.
                            If ((colFormVal(i)(2) = strFrmName) Or Not blnFrm) AndAlso colFormVal(i)(3) = strTagName AndAlso colFormVal(i)(4) = strType AndAlso colFormVal(i)(5) = strName Then
                                If colFormVal(i)(16) = "" Then
                                    ' The password is checked only before the first record of a
                                    ' round, and only when this directory has not been accepted
                                    ' yet; strPswUrlBak remembers the accepted directory.
                                    If intSetNum = 0 Then
                                        If Not strBak = strPswUrlBak Then
                                            If Not clsEnv.Fields.Password = clsEnv.NONPASS Then
                                                If clsEnv.PassCheckOk = False Then
                                                    frmMain.blnPasswdOK = False
                                                    frmMain.blnPasswdSet = False
                                                    SetForegroundWindow(intWinHandle)
                                                    SetWindowLong(frmPasswd.Handle, GWL_HWNDPARENT, intWinHandle)
                                                    frmPasswd.ShowDialog()
                                                    ' A refused password leaves blnPswOkFlg False for
                                                    ' the rest of this pass. Matching records are still
                                                    ' counted in slot (16), but nothing is written.
                                                    If frmMain.blnPasswdOK = False Then
                                                        blnPswOkFlg = False
                                                    Else
                                                        strPswUrlBak = strBak
                                                        If clsEnv.Fields.PasswdOne Then clsEnv.PassCheckOk = True
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                    If blnPswOkFlg And blnEnb Then
                                        If strCheck <> "" Then
                                            ' For radio and checkbox, only the element whose value
                                            ' equals the record's slot (6) gets its checked state
                                            ' from slot (7). Other elements of the group are left
                                            ' as they are.
                                            If colFormVal(i)(6) = strValue Then
                                                If colFormVal(i)(7) <> False Then
                                                    If Not spInput Is Nothing Then
                                                        spInput.checked = True
                                                    End If
                                                Else
                                                    If Not spInput Is Nothing Then
                                                        spInput.checked = False
                                                    End If
                                                End If
                                            End If
                                        Else
                                            ' Other fields get slot (6) through the interface that
                                            ' matches the element's tag.
                                            If Not spInput Is Nothing Then
                                                spInput.value = colFormVal(i)(6)
                                            ElseIf Not spArea Is Nothing Then
                                                spArea.value = colFormVal(i)(6)
                                            ElseIf Not spSelect Is Nothing Then
                                                spSelect.value = colFormVal(i)(6)
                                            End If
                                        End If
                                        ' Pumps pending window messages around a 1 ms pause so the
                                        ' application stays responsive during long fills.
                                        System.Windows.Forms.Application.DoEvents()
                                        System.Threading.Thread.Sleep(1)
                                        System.Windows.Forms.Application.DoEvents()
                                    End If
                                    ' Slot (16) counts uses as a string, and its first use ('1')
                                    ' adds to intSetNum. Example: with 3 records, after the third
                                    ' distinct match intSetNum is 3 and the sub exits, so
                                    ' SetWebFormAll skips the second pass and the frames.
                                    colFormVal(i)(16) = "" & Val(colFormVal(i)(16)) + 1
                                    If colFormVal(i)(16) = "1" Then intSetNum = intSetNum + 1
                                    If intSetNum >= colFormVal.Count Then Exit Sub
                                    Exit For
                                End If
                            End If
                        Next i
                    End If

                End If

            Next intHtml

        Catch ex As Exception
            Dim Stack As New StackTrace(False)
            Dim strModule As String = Stack.GetFrame(0).GetMethod().ReflectedType.FullName
            Dim strProc As String = Stack.GetFrame(0).GetMethod().Name
            SystemError(strModule & "." & strProc, ex, False)
        End Try

    End Sub

    Private Function IsSameAuthority(ByVal strUrl1 As String, ByVal strUrl2 As String) As Boolean

        Dim uri1 As Uri = Nothing
        Dim uri2 As Uri = Nothing
        If Not Uri.TryCreate(strUrl1, UriKind.Absolute, uri1) OrElse Not Uri.TryCreate(strUrl2, UriKind.Absolute, uri2) Then
            Return False
        End If
        Return String.Compare(uri1.GetLeftPart(UriPartial.Authority), uri2.GetLeftPart(UriPartial.Authority), StringComparison.OrdinalIgnoreCase) = 0

    End Function

    ''' <summary>
    ''' Decodes a null-padded ANSI buffer as Shift-JIS and cuts it at the first null, so bytes 'ABC'
    ''' followed by zeros give 'ABC'. On failure the error is logged and an empty string is
    ''' returned.
    ''' </summary>
    Private Function StripNulls(ByVal bytOrg As Byte()) As String

        Dim strWork As String = ""

        Try

            strWork = System.Text.Encoding.GetEncoding("SHIFT-JIS").GetString(bytOrg)
            Dim pos As Integer
            pos = strWork.IndexOf(vbNullChar)
            If pos >= 0 Then
                strWork = strWork.Substring(0, pos)
            End If

        Catch ex As Exception
            Dim Stack As New StackTrace(False)
            Dim strModule As String = Stack.GetFrame(0).GetMethod().ReflectedType.FullName
            Dim strProc As String = Stack.GetFrame(0).GetMethod().Name
            SystemError(strModule & "." & strProc, ex, False)
        End Try

        Return strWork

    End Function

    ''****************************************************************
    ''システムエラー処理
    Private Sub SystemError(ByVal funcnm As String, ByVal ex As Exception)
        ' This two-argument form shows the message box as well as logging.
        SystemError(funcnm, ex, True)
    End Sub

    ''' <summary>
    ''' Writes funcnm and the exception to the trace log and, when dsp is True, shows them in a
    ''' message box. Any error raised while reporting is swallowed, so reporting never throws back
    ''' to the caller.
    ''' </summary>
    Private Sub SystemError(ByVal funcnm As String, ByVal ex As Exception, ByVal dsp As Boolean)

        Try

            WriteTraceLog(funcnm, ex)
            If dsp Then
                MessageBox.Show("<System Error>" & vbCrLf & funcnm & "  " & vbCrLf & vbCrLf & ex.Message, clsMain.ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex2 As Exception
            'エラー処理中にエラーが発生しました
        End Try

    End Sub

End Module
