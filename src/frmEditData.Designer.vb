<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditData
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
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEditData))
		Me.dgvList = New System.Windows.Forms.DataGridView()
		Me.btnSave = New System.Windows.Forms.Button()
		Me.clmTtl = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.clmUrl = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.clmFrm = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.clmTag = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.clmTyp = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.clmNam = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.clmVal = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.clmChk = New System.Windows.Forms.DataGridViewTextBoxColumn()
		CType(Me.dgvList, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'dgvList
		'
		Me.dgvList.AllowUserToAddRows = False
		Me.dgvList.AllowUserToDeleteRows = False
		Me.dgvList.AllowUserToResizeRows = False
		Me.dgvList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.dgvList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
		Me.dgvList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.clmTtl, Me.clmUrl, Me.clmFrm, Me.clmTag, Me.clmTyp, Me.clmNam, Me.clmVal, Me.clmChk})
		Me.dgvList.Location = New System.Drawing.Point(8, 8)
		Me.dgvList.Name = "dgvList"
		Me.dgvList.RowHeadersVisible = False
		Me.dgvList.RowTemplate.Height = 21
		Me.dgvList.Size = New System.Drawing.Size(891, 355)
		Me.dgvList.TabIndex = 0
		'
		'btnSave
		'
		Me.btnSave.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btnSave.Location = New System.Drawing.Point(8, 369)
		Me.btnSave.Name = "btnSave"
		Me.btnSave.Size = New System.Drawing.Size(891, 21)
		Me.btnSave.TabIndex = 10
		Me.btnSave.Text = "SAVE"
		Me.btnSave.UseVisualStyleBackColor = True
		'
		'clmTtl
		'
		Me.clmTtl.HeaderText = "Title"
		Me.clmTtl.Name = "clmTtl"
		Me.clmTtl.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
		Me.clmTtl.Width = 150
		'
		'clmUrl
		'
		Me.clmUrl.HeaderText = "Url"
		Me.clmUrl.Name = "clmUrl"
		Me.clmUrl.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
		Me.clmUrl.Width = 150
		'
		'clmFrm
		'
		Me.clmFrm.HeaderText = "Form Name/Id"
		Me.clmFrm.Name = "clmFrm"
		Me.clmFrm.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
		'
		'clmTag
		'
		Me.clmTag.HeaderText = "Tag Name"
		Me.clmTag.Name = "clmTag"
		Me.clmTag.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
		Me.clmTag.Width = 80
		'
		'clmTyp
		'
		Me.clmTyp.HeaderText = "Type"
		Me.clmTyp.Name = "clmTyp"
		Me.clmTyp.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
		Me.clmTyp.Width = 80
		'
		'clmNam
		'
		Me.clmNam.HeaderText = "Name/Id"
		Me.clmNam.Name = "clmNam"
		Me.clmNam.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
		'
		'clmVal
		'
		Me.clmVal.HeaderText = "Value"
		Me.clmVal.Name = "clmVal"
		Me.clmVal.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
		Me.clmVal.Width = 150
		'
		'clmChk
		'
		Me.clmChk.HeaderText = "Checked"
		Me.clmChk.Name = "clmChk"
		Me.clmChk.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
		Me.clmChk.Width = 60
		'
		'frmEditData
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(907, 396)
		Me.Controls.Add(Me.btnSave)
		Me.Controls.Add(Me.dgvList)
		Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Name = "frmEditData"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Edit SavedData"
		CType(Me.dgvList, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents dgvList As System.Windows.Forms.DataGridView
	Friend WithEvents btnSave As System.Windows.Forms.Button
	Friend WithEvents clmTtl As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents clmUrl As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents clmFrm As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents clmTag As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents clmTyp As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents clmNam As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents clmVal As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents clmChk As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
