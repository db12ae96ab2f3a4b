' Stores the application settings as an XML file in an "Env" subfolder of the application base
' directory, kept in memory in the shared Fields object. Call initialize first: it runs
' deserialize, then replaces an empty Password with NONPASS and saves. deserialize replaces Fields
' with the file's contents. If the file or folder is missing, it creates the file from the current
' defaults. If the content cannot be read, the user can reset (which starts an evaluation through
' clsLicense.SetLicEva and saves) or close the main form. A stored VersionDate below
' VersionDateOrg is raised to it and saved again.
Imports System.Xml.Serialization
Imports System.IO
Public Class clsEnv

#Region " member field "

    ''' <summary>
    ''' サブディレクトリ名
    ''' </summary>
    ''' <remarks></remarks>
    Const FLD_SETTINGS As String = "Env"

    ''' <summary>
    ''' ファイル名
    ''' </summary>
    ''' <remarks></remarks>
    Const FIL_SETTINGS As String = "Env.xml"


    ''' <summary>
    ''' deserialize compares the stored VersionDate with this number, and any smaller value is
    ''' replaced by it and written back.
    ''' </summary>
    Const VersionDateOrg As Int64 = 20101207000001 'バージョンアップ時の判定にextype_eの拡張子と拡張子形式を文字列で保持するカラム追加

#End Region

#Region " member const "

    ''' <summary>
    ''' Default Password, which initialize also writes back whenever the loaded Password is empty.
    ''' </summary>
    Public Const NONPASS As String = "***KYDAJoaJDKHGeX***"

#End Region

#Region " member Struct "

    ''' <summary>
    ''' XmlSerializer writes and reads these public fields. Their initializers give the values for a
    ''' newly created file and for any element missing from an existing one.
    ''' </summary>
    Public Class clsEnvF
        Public MainLoopTimer As Integer = 2000 'メインフォームの監視間隔
        Public AllWinChekCnt As Integer = 10 '全ウィンドウに反応しない場合の制御停止回数
        Public EvaFlag As Boolean = False
        Public EvaDate As String = ""
        Public IeFrame As String() = New String() {"IEFrame"}
        Public License As String = "***KOHdaKKYDAJoaJDKHGeLKKanJJdjuSUKOHR***"
        Public Password As String = NONPASS
        Public PasswdOne As Boolean = True
        ''' <summary>
        ''' The Int64 constant is converted implicitly to its 14-digit string form.
        ''' </summary>
        Public VersionDate As String = VersionDateOrg 'バージョンアップチェック用
        ''' <summary>
        ''' Holds the construction time as yyyyMMddHHmmss, but a value found in the file replaces
        ''' it.
        ''' </summary>
        Public VersionDate2 As String = Now.ToString("yyyyMMddHHmmss") 'バージョンアップチェック用
    End Class

#End Region

#Region " member static Variable "


    ''' <summary>
    ''' deserialize replaces this instance as a whole, so a reference kept elsewhere to the old
    ''' instance stops seeing later loads.
    ''' </summary>
    Public Shared Fields As New clsEnvF
    Public Shared PassCheckOk As Boolean = False 'パスワード入力してログインしない

#End Region

#Region " static New "

    ''' <summary>
    ''' The load must come before the Password check so that the check sees the file's value rather
    ''' than the default.
    ''' </summary>
    Public Shared Sub initialize()
        deserialize()

        'クラス作成の初期化設定パスワード設定があるか判定
        If Fields.Password = "" Then
            Fields.Password = NONPASS
            serialize()
        End If

    End Sub

#End Region

#Region " static member serialize, deserialize "

    ''' <summary>
    ''' クラス Env を シリアル化して Env.xml に書き込む
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub serialize()
        Dim fldsettings As String = AppDomain.CurrentDomain.BaseDirectory
        Dim msg As String
        ' Plain concatenation, which relies on BaseDirectory already ending in a path separator.
        Dim filpath As String = fldsettings + FLD_SETTINGS + "\" + FIL_SETTINGS
        ' XML ファイルへの書き込みを行う
        Try
            ' Creating the folder first stops StreamWriter from failing on a first run, when the
            ' folder does not exist yet.
            If Not Directory.Exists(fldsettings + FLD_SETTINGS) Then
                Directory.CreateDirectory(fldsettings + FLD_SETTINGS)
            End If
            ' False overwrites the whole file. Encoding.Default must match the encoding the reader
            ' uses in deserialize.
            Dim writer As New StreamWriter(filpath, False, System.Text.Encoding.Default)
            Try
                ' シリアライザの作成
                Dim serializer As XmlSerializer = New XmlSerializer(GetType(clsEnvF))
                ' シリアル化し、XML ファイルへ書き込む
                serializer.Serialize(writer, Fields)
            Catch ex As Exception
                msg = "環境設定ファイル(" + filpath + ")の書き込みに失敗しました。"
                WriteTraceLog("Serialize Error:" + msg, Nothing)
                WriteTraceLog("Serialize Error:" + ex.Message, Nothing)
                ' The wrapped exception is caught again by the outer handler, so one failure is
                ' logged twice and reaches the caller nested two levels deep.
                Throw New Exception(msg, ex)
            Finally
                writer.Close()
            End Try
        Catch ex As Exception
            msg = "環境設定ファイル(" + filpath + ")の書き込みに失敗しました。"
            WriteTraceLog("Serialize Error:" + msg, Nothing)
            WriteTraceLog("Serialize Error:" + ex.Message, Nothing)
            Throw New Exception(msg, ex)
        End Try

    End Sub

    ''' <summary>
    ''' XML ファイル (Env.xml) からデータを読み込み、クラス Env へ格納する
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub deserialize()
        Dim fldsettings As String = AppDomain.CurrentDomain.BaseDirectory
        Dim msg As String
        Dim filpath As String = fldsettings + FLD_SETTINGS + "\" + FIL_SETTINGS
        ' XML ファイルの読み込みを行う
        Try
            ' A missing file or folder throws here, before the inner Try, so it goes to the
            ' FileNotFound and DirectoryNotFound handlers below.
            Dim reader As New StreamReader(filpath, System.Text.Encoding.Default)
            Try
                ' デシリアライザの作成
                Dim serializer As XmlSerializer = New XmlSerializer(GetType(clsEnvF))
                ' XML ファイルを読み込み逆シリアル化する
                Fields = CType(serializer.Deserialize(reader), clsEnvF)
                ' There is no Finally, so the reader is closed on this success path and again
                ' separately in the Catch.
                reader.Close()
            Catch ex As Exception
                reader.Close()
                msg = "環境設定ファイル(" + filpath + ")の読み込みに失敗しました。"
                WriteTraceLog("Deserialize Error:" + msg, Nothing)
                WriteTraceLog("Deserialize Error:" + ex.Message, Nothing)
                MessageBox.Show("環境設定ファイルの読み込みに失敗しました。　" + vbCrLf + vbCrLf + "Environmental configuration file reading failure.　", clsMain.ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' On Yes, SetLicEva sets the evaluation fields and saves. The Fields saved are the
                ' previous ones, because Fields is only assigned when deserializing succeeds. On
                ' No, execution still continues to the version check after the form is closed.
                If MessageBox.Show("環境設定を全て初期化しますか?　" + vbCrLf + vbCrLf + "Initialize all the environmental setting?　", clsMain.ProgTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    clsLicense.SetLicEva(False)
                    serialize()
                Else
                    MessageBox.Show("終了します。再実行をお試しください。　" + vbCrLf + vbCrLf + "Finished. Please try a rerun.　", clsMain.ProgTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    frmMain.Close()
                End If

            End Try
            ' Runs after a successful read and after a reset. For example, a stored value of
            ' 20090101000000 is lower, so it is raised and saved.
            If Fields.VersionDate < VersionDateOrg Then '@@@@@バージョンアップ時の判定にextype_eの拡張子と拡張子形式を文字列で保持するカラム追加
                Fields.VersionDate = VersionDateOrg
                serialize()
            End If
        Catch confnf As System.IO.FileNotFoundException
            ' First run: the file is written from the defaults currently held in Fields.
            serialize()
            msg = "環境設定ファイル(" + filpath + ")を作成しました。"
            WriteTraceLog("Deserialize Info:" + msg, Nothing)
        Catch dnf As System.IO.DirectoryNotFoundException
            serialize()
            msg = "環境設定ファイル(" + filpath + ")を作成しました。"
            WriteTraceLog("Deserialize Info:" + msg, Nothing)
        Catch ex As Exception
            ' Any other failure is only logged, and Fields keeps its earlier values.
            msg = "環境設定ファイル(" + filpath + ")の読み込みに失敗しました。"
            WriteTraceLog("Deserialize Error:" + msg, Nothing)
            WriteTraceLog("Deserialize Error:" + ex.Message, Nothing)
        End Try
    End Sub

#End Region

End Class
