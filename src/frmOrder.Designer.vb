<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOrder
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOrder))
        Me.lstOrder1 = New System.Windows.Forms.ListBox()
        Me.lstOrder2 = New System.Windows.Forms.ListBox()
        Me.btnUp = New System.Windows.Forms.Button()
        Me.btnDown = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lstOrder1
        '
        Me.lstOrder1.FormattingEnabled = True
        Me.lstOrder1.ItemHeight = 12
        Me.lstOrder1.Location = New System.Drawing.Point(12, 12)
        Me.lstOrder1.Name = "lstOrder1"
        Me.lstOrder1.Size = New System.Drawing.Size(672, 304)
        Me.lstOrder1.TabIndex = 0
        '
        'lstOrder2
        '
        Me.lstOrder2.FormattingEnabled = True
        Me.lstOrder2.ItemHeight = 12
        Me.lstOrder2.Location = New System.Drawing.Point(514, 12)
        Me.lstOrder2.Name = "lstOrder2"
        Me.lstOrder2.Size = New System.Drawing.Size(170, 304)
        Me.lstOrder2.TabIndex = 1
        Me.lstOrder2.Visible = False
        '
        'btnUp
        '
        Me.btnUp.Location = New System.Drawing.Point(690, 12)
        Me.btnUp.Name = "btnUp"
        Me.btnUp.Size = New System.Drawing.Size(21, 141)
        Me.btnUp.TabIndex = 2
        Me.btnUp.Text = "↑"
        Me.btnUp.UseVisualStyleBackColor = True
        '
        'btnDown
        '
        Me.btnDown.Location = New System.Drawing.Point(690, 175)
        Me.btnDown.Name = "btnDown"
        Me.btnDown.Size = New System.Drawing.Size(21, 141)
        Me.btnDown.TabIndex = 3
        Me.btnDown.Text = "↓"
        Me.btnDown.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Location = New System.Drawing.Point(12, 322)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(699, 21)
        Me.btnSave.TabIndex = 11
        Me.btnSave.Text = "SAVE"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'frmOrder
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(721, 349)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnDown)
        Me.Controls.Add(Me.btnUp)
        Me.Controls.Add(Me.lstOrder2)
        Me.Controls.Add(Me.lstOrder1)
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmOrder"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Order SavedData"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lstOrder1 As System.Windows.Forms.ListBox
    Friend WithEvents lstOrder2 As System.Windows.Forms.ListBox
    Friend WithEvents btnUp As System.Windows.Forms.Button
    Friend WithEvents btnDown As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
End Class
