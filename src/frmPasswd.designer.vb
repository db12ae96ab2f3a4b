<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPasswd
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPasswd))
        Me.txtPasswd1 = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblPasswd2 = New System.Windows.Forms.Label
        Me.txtPasswd2 = New System.Windows.Forms.TextBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'txtPasswd1
        '
        Me.txtPasswd1.Location = New System.Drawing.Point(124, 12)
        Me.txtPasswd1.Name = "txtPasswd1"
        Me.txtPasswd1.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPasswd1.Size = New System.Drawing.Size(177, 19)
        Me.txtPasswd1.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 12)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Password"
        '
        'lblPasswd2
        '
        Me.lblPasswd2.AutoSize = True
        Me.lblPasswd2.Location = New System.Drawing.Point(12, 40)
        Me.lblPasswd2.Name = "lblPasswd2"
        Me.lblPasswd2.Size = New System.Drawing.Size(107, 12)
        Me.lblPasswd2.TabIndex = 4
        Me.lblPasswd2.Text = "Password(confirm)"
        '
        'txtPasswd2
        '
        Me.txtPasswd2.Location = New System.Drawing.Point(124, 37)
        Me.txtPasswd2.Name = "txtPasswd2"
        Me.txtPasswd2.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPasswd2.Size = New System.Drawing.Size(177, 19)
        Me.txtPasswd2.TabIndex = 1
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(310, 11)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(42, 46)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'frmPasswd
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(364, 69)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lblPasswd2)
        Me.Controls.Add(Me.txtPasswd2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtPasswd1)
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPasswd"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Password"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtPasswd1 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblPasswd2 As System.Windows.Forms.Label
    Friend WithEvents txtPasswd2 As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
End Class
