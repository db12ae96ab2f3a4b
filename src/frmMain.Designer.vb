<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.tmrMain = New System.Windows.Forms.Timer(Me.components)
        Me.nicMain = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.mnuMain = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuWebPage = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuVersion = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuLicense = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSepa1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuPassword = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuPswLock = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuPswLockEna = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuPswLockOne = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuPswLockDis = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSepa2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuEditFocused = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuInputFocused = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuFocused = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuSepa3 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuOrderTitle = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDeleteTitle = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDelete = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuRenameTitle = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRename = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuEditSavedData = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuEdit = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuSepa4 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuAutoInputSite = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAuto = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuWebFormInput = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuWebFormSave = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSepa5 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuEnd = New System.Windows.Forms.ToolStripMenuItem
        Me.lblMessage = New System.Windows.Forms.Label
        Me.tmrStart = New System.Windows.Forms.Timer(Me.components)
        Me.tmrInit = New System.Windows.Forms.Timer(Me.components)
        Me.tmrShot = New System.Windows.Forms.Timer(Me.components)
        Me.mnuMain.SuspendLayout()
        Me.mnuPswLock.SuspendLayout()
        Me.SuspendLayout()
        '
        'tmrMain
        '
        '
        'nicMain
        '
        Me.nicMain.ContextMenuStrip = Me.mnuMain
        Me.nicMain.Icon = CType(resources.GetObject("nicMain.Icon"), System.Drawing.Icon)
        Me.nicMain.Visible = True
        '
        'mnuMain
        '
        Me.mnuMain.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.mnuMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuWebPage, Me.mnuVersion, Me.mnuLicense, Me.mnuSepa1, Me.mnuPassword, Me.mnuSepa2, Me.mnuEditFocused, Me.mnuInputFocused, Me.mnuSepa3, Me.mnuOrderTitle, Me.mnuDeleteTitle, Me.mnuRenameTitle, Me.mnuEditSavedData, Me.mnuSepa4, Me.mnuAutoInputSite, Me.mnuWebFormInput, Me.mnuWebFormSave, Me.mnuSepa5, Me.mnuEnd})
        Me.mnuMain.Name = "mnuMain"
        Me.mnuMain.ShowImageMargin = False
        Me.mnuMain.Size = New System.Drawing.Size(256, 364)
        '
        'mnuWebPage
        '
        Me.mnuWebPage.Name = "mnuWebPage"
        Me.mnuWebPage.Size = New System.Drawing.Size(255, 22)
        Me.mnuWebPage.Text = "RalroLin Web Page (作者 WEBページ)"
        '
        'mnuVersion
        '
        Me.mnuVersion.Name = "mnuVersion"
        Me.mnuVersion.Size = New System.Drawing.Size(255, 22)
        Me.mnuVersion.Text = "Version Info.    (バージョン情報)"
        '
        'mnuLicense
        '
        Me.mnuLicense.Name = "mnuLicense"
        Me.mnuLicense.Size = New System.Drawing.Size(255, 22)
        Me.mnuLicense.Text = "License Key      (ライセンスキー)"
        '
        'mnuSepa1
        '
        Me.mnuSepa1.Name = "mnuSepa1"
        Me.mnuSepa1.Size = New System.Drawing.Size(252, 6)
        '
        'mnuPassword
        '
        Me.mnuPassword.DropDown = Me.mnuPswLock
        Me.mnuPassword.Enabled = False
        Me.mnuPassword.Name = "mnuPassword"
        Me.mnuPassword.Size = New System.Drawing.Size(255, 22)
        Me.mnuPassword.Text = "Password Lock    (パスワードロック)"
        '
        'mnuPswLock
        '
        Me.mnuPswLock.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.mnuPswLock.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPswLockEna, Me.mnuPswLockOne, Me.mnuPswLockDis})
        Me.mnuPswLock.Name = "mnuPswLock"
        Me.mnuPswLock.OwnerItem = Me.mnuPassword
        Me.mnuPswLock.ShowCheckMargin = True
        Me.mnuPswLock.ShowImageMargin = False
        Me.mnuPswLock.Size = New System.Drawing.Size(203, 70)
        '
        'mnuPswLockEna
        '
        Me.mnuPswLockEna.Name = "mnuPswLockEna"
        Me.mnuPswLockEna.Size = New System.Drawing.Size(202, 22)
        Me.mnuPswLockEna.Text = "Enable All Time (毎回)"
        '
        'mnuPswLockOne
        '
        Me.mnuPswLockOne.Name = "mnuPswLockOne"
        Me.mnuPswLockOne.Size = New System.Drawing.Size(202, 22)
        Me.mnuPswLockOne.Text = "Enable One Time (初回)"
        '
        'mnuPswLockDis
        '
        Me.mnuPswLockDis.Name = "mnuPswLockDis"
        Me.mnuPswLockDis.Size = New System.Drawing.Size(202, 22)
        Me.mnuPswLockDis.Text = "Disable         (無効)"
        '
        'mnuSepa2
        '
        Me.mnuSepa2.Name = "mnuSepa2"
        Me.mnuSepa2.Size = New System.Drawing.Size(252, 6)
        '
        'mnuEditFocused
        '
        Me.mnuEditFocused.Enabled = False
        Me.mnuEditFocused.Name = "mnuEditFocused"
        Me.mnuEditFocused.Size = New System.Drawing.Size(255, 22)
        Me.mnuEditFocused.Text = "Edit  FocusText  (転送テキスト編集)"
        '
        'mnuInputFocused
        '
        Me.mnuInputFocused.DropDown = Me.mnuFocused
        Me.mnuInputFocused.Enabled = False
        Me.mnuInputFocused.Name = "mnuInputFocused"
        Me.mnuInputFocused.Size = New System.Drawing.Size(255, 22)
        Me.mnuInputFocused.Text = "Input FocusText  (フォーカス　転送)"
        '
        'mnuFocused
        '
        Me.mnuFocused.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.mnuFocused.Name = "mnuFocused"
        Me.mnuFocused.OwnerItem = Me.mnuInputFocused
        Me.mnuFocused.ShowImageMargin = False
        Me.mnuFocused.Size = New System.Drawing.Size(36, 4)
        '
        'mnuSepa3
        '
        Me.mnuSepa3.Name = "mnuSepa3"
        Me.mnuSepa3.Size = New System.Drawing.Size(252, 6)
        '
        'mnuOrderTitle
        '
        Me.mnuOrderTitle.Enabled = False
        Me.mnuOrderTitle.Name = "mnuOrderTitle"
        Me.mnuOrderTitle.Size = New System.Drawing.Size(255, 22)
        Me.mnuOrderTitle.Text = "Order  SavedData (保存データ順変更)"
        '
        'mnuDeleteTitle
        '
        Me.mnuDeleteTitle.DropDown = Me.mnuDelete
        Me.mnuDeleteTitle.Enabled = False
        Me.mnuDeleteTitle.Name = "mnuDeleteTitle"
        Me.mnuDeleteTitle.Size = New System.Drawing.Size(255, 22)
        Me.mnuDeleteTitle.Text = "Delete SavedData (保存データ　削除)"
        '
        'mnuDelete
        '
        Me.mnuDelete.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.mnuDelete.Name = "mnuDelete"
        Me.mnuDelete.OwnerItem = Me.mnuDeleteTitle
        Me.mnuDelete.ShowImageMargin = False
        Me.mnuDelete.Size = New System.Drawing.Size(36, 4)
        '
        'mnuRenameTitle
        '
        Me.mnuRenameTitle.DropDown = Me.mnuRename
        Me.mnuRenameTitle.Enabled = False
        Me.mnuRenameTitle.Name = "mnuRenameTitle"
        Me.mnuRenameTitle.Size = New System.Drawing.Size(255, 22)
        Me.mnuRenameTitle.Text = "Rename SavedData (保存データ名変更)"
        '
        'mnuRename
        '
        Me.mnuRename.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.mnuRename.Name = "mnuRename"
        Me.mnuRename.OwnerItem = Me.mnuRenameTitle
        Me.mnuRename.ShowImageMargin = False
        Me.mnuRename.Size = New System.Drawing.Size(36, 4)
        '
        'mnuEditSavedData
        '
        Me.mnuEditSavedData.DropDown = Me.mnuEdit
        Me.mnuEditSavedData.Enabled = False
        Me.mnuEditSavedData.Name = "mnuEditSavedData"
        Me.mnuEditSavedData.Size = New System.Drawing.Size(255, 22)
        Me.mnuEditSavedData.Text = "Edit   SavedData (保存データ　編集)"
        '
        'mnuEdit
        '
        Me.mnuEdit.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.mnuEdit.Name = "mnuEdit"
        Me.mnuEdit.OwnerItem = Me.mnuEditSavedData
        Me.mnuEdit.ShowImageMargin = False
        Me.mnuEdit.Size = New System.Drawing.Size(128, 26)
        '
        'mnuSepa4
        '
        Me.mnuSepa4.Name = "mnuSepa4"
        Me.mnuSepa4.Size = New System.Drawing.Size(252, 6)
        '
        'mnuAutoInputSite
        '
        Me.mnuAutoInputSite.DropDown = Me.mnuAuto
        Me.mnuAutoInputSite.Enabled = False
        Me.mnuAutoInputSite.Name = "mnuAutoInputSite"
        Me.mnuAutoInputSite.Size = New System.Drawing.Size(255, 22)
        Me.mnuAutoInputSite.Text = "Input Web Auto   (フォーム自動入力)"
        '
        'mnuAuto
        '
        Me.mnuAuto.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.mnuAuto.Name = "mnuAuto"
        Me.mnuAuto.OwnerItem = Me.mnuAutoInputSite
        Me.mnuAuto.ShowCheckMargin = True
        Me.mnuAuto.ShowImageMargin = False
        Me.mnuAuto.Size = New System.Drawing.Size(61, 4)
        '
        'mnuWebFormInput
        '
        Me.mnuWebFormInput.Enabled = False
        Me.mnuWebFormInput.Name = "mnuWebFormInput"
        Me.mnuWebFormInput.Size = New System.Drawing.Size(255, 22)
        Me.mnuWebFormInput.Text = "Input Web Manual (フォーム手動入力)"
        '
        'mnuWebFormSave
        '
        Me.mnuWebFormSave.Enabled = False
        Me.mnuWebFormSave.Name = "mnuWebFormSave"
        Me.mnuWebFormSave.Size = New System.Drawing.Size(255, 22)
        Me.mnuWebFormSave.Text = "Save  Web Form   (フォーム保存)"
        '
        'mnuSepa5
        '
        Me.mnuSepa5.Name = "mnuSepa5"
        Me.mnuSepa5.Size = New System.Drawing.Size(252, 6)
        '
        'mnuEnd
        '
        Me.mnuEnd.Name = "mnuEnd"
        Me.mnuEnd.Size = New System.Drawing.Size(255, 22)
        Me.mnuEnd.Text = "End              (終了)"
        '
        'lblMessage
        '
        Me.lblMessage.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblMessage.Font = New System.Drawing.Font("ＭＳ ゴシック", 14.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMessage.Location = New System.Drawing.Point(0, 0)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(270, 56)
        Me.lblMessage.TabIndex = 4
        Me.lblMessage.Text = "WebFormInput Execute..."
        Me.lblMessage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'tmrStart
        '
        Me.tmrStart.Interval = 1
        '
        'tmrInit
        '
        Me.tmrInit.Interval = 1
        '
        'tmrShot
        '
        Me.tmrShot.Interval = 1000
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(272, 58)
        Me.Controls.Add(Me.lblMessage)
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "WebFormInput"
        Me.mnuMain.ResumeLayout(False)
        Me.mnuPswLock.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tmrMain As System.Windows.Forms.Timer
    Friend WithEvents nicMain As System.Windows.Forms.NotifyIcon
    Friend WithEvents mnuMain As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuWebFormSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWebFormInput As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAutoInputSite As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAuto As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuSepa1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuSepa2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuEnd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSepa3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuRenameTitle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRename As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuDeleteTitle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDelete As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents tmrStart As System.Windows.Forms.Timer
    Friend WithEvents mnuLicense As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSepa4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tmrInit As System.Windows.Forms.Timer
    Friend WithEvents mnuPassword As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPswLock As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuPswLockEna As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPswLockDis As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tmrShot As System.Windows.Forms.Timer
    Friend WithEvents mnuSepa5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuEditFocused As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuInputFocused As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFocused As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuPswLockOne As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditSavedData As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEdit As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuVersion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuWebPage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOrderTitle As System.Windows.Forms.ToolStripMenuItem
End Class
