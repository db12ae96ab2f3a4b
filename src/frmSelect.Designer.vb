<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelect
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSelect))
        Me.dgvList = New System.Windows.Forms.DataGridView
        Me.clmNo = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.clmSaveDate = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.clmSaveTitle = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.btnSelect = New System.Windows.Forms.Button
        CType(Me.dgvList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgvList
        '
        Me.dgvList.AllowUserToAddRows = False
        Me.dgvList.AllowUserToDeleteRows = False
        Me.dgvList.AllowUserToResizeRows = False
        Me.dgvList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.clmNo, Me.clmSaveDate, Me.clmSaveTitle})
        Me.dgvList.Location = New System.Drawing.Point(8, 8)
        Me.dgvList.MultiSelect = False
        Me.dgvList.Name = "dgvList"
        Me.dgvList.ReadOnly = True
        Me.dgvList.RowHeadersVisible = False
        Me.dgvList.RowTemplate.Height = 21
        Me.dgvList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvList.Size = New System.Drawing.Size(493, 117)
        Me.dgvList.TabIndex = 0
        '
        'clmNo
        '
        Me.clmNo.HeaderText = "No."
        Me.clmNo.Name = "clmNo"
        Me.clmNo.ReadOnly = True
        Me.clmNo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.clmNo.Width = 40
        '
        'clmSaveDate
        '
        Me.clmSaveDate.HeaderText = "Save Date Dime"
        Me.clmSaveDate.Name = "clmSaveDate"
        Me.clmSaveDate.ReadOnly = True
        Me.clmSaveDate.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.clmSaveDate.Width = 150
        '
        'clmSaveTitle
        '
        Me.clmSaveTitle.HeaderText = "Save Data Name"
        Me.clmSaveTitle.Name = "clmSaveTitle"
        Me.clmSaveTitle.ReadOnly = True
        Me.clmSaveTitle.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.clmSaveTitle.Width = 300
        '
        'btnSelect
        '
        Me.btnSelect.Location = New System.Drawing.Point(6, 131)
        Me.btnSelect.Name = "btnSelect"
        Me.btnSelect.Size = New System.Drawing.Size(497, 20)
        Me.btnSelect.TabIndex = 1
        Me.btnSelect.Text = "SELECT"
        Me.btnSelect.UseVisualStyleBackColor = True
        '
        'frmSelect
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(509, 156)
        Me.Controls.Add(Me.btnSelect)
        Me.Controls.Add(Me.dgvList)
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSelect"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Select Form Data "
        CType(Me.dgvList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dgvList As System.Windows.Forms.DataGridView
    Friend WithEvents btnSelect As System.Windows.Forms.Button
    Friend WithEvents clmNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmSaveDate As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmSaveTitle As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
