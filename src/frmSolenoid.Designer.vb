Partial Class frmSolenoid

#Region " Windows Form Designer 生成コード "

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents dgdSolenoid As System.Windows.Forms.DataGrid
    Friend WithEvents cmbCylinder As System.Windows.Forms.ComboBox
    Friend WithEvents btnApply As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmSolenoid))
        Me.dgdSolenoid = New System.Windows.Forms.DataGrid
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.cmbCylinder = New System.Windows.Forms.ComboBox
        Me.btnApply = New System.Windows.Forms.Button
        CType(Me.dgdSolenoid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgdSolenoid
        '
        Me.dgdSolenoid.AccessibleDescription = CType(resources.GetObject("dgdSolenoid.AccessibleDescription"), String)
        Me.dgdSolenoid.AccessibleName = CType(resources.GetObject("dgdSolenoid.AccessibleName"), String)
        Me.dgdSolenoid.Anchor = CType(resources.GetObject("dgdSolenoid.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.dgdSolenoid.BackgroundImage = CType(resources.GetObject("dgdSolenoid.BackgroundImage"), System.Drawing.Image)
        Me.dgdSolenoid.CaptionFont = CType(resources.GetObject("dgdSolenoid.CaptionFont"), System.Drawing.Font)
        Me.dgdSolenoid.CaptionText = resources.GetString("dgdSolenoid.CaptionText")
        Me.dgdSolenoid.CaptionVisible = False
        Me.dgdSolenoid.DataMember = ""
        Me.dgdSolenoid.Dock = CType(resources.GetObject("dgdSolenoid.Dock"), System.Windows.Forms.DockStyle)
        Me.dgdSolenoid.Enabled = CType(resources.GetObject("dgdSolenoid.Enabled"), Boolean)
        Me.dgdSolenoid.Font = CType(resources.GetObject("dgdSolenoid.Font"), System.Drawing.Font)
        Me.dgdSolenoid.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgdSolenoid.ImeMode = CType(resources.GetObject("dgdSolenoid.ImeMode"), System.Windows.Forms.ImeMode)
        Me.dgdSolenoid.Location = CType(resources.GetObject("dgdSolenoid.Location"), System.Drawing.Point)
        Me.dgdSolenoid.Name = "dgdSolenoid"
        Me.dgdSolenoid.RightToLeft = CType(resources.GetObject("dgdSolenoid.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.dgdSolenoid.Size = CType(resources.GetObject("dgdSolenoid.Size"), System.Drawing.Size)
        Me.dgdSolenoid.TabIndex = CType(resources.GetObject("dgdSolenoid.TabIndex"), Integer)
        Me.dgdSolenoid.Visible = CType(resources.GetObject("dgdSolenoid.Visible"), Boolean)
        '
        'btnOK
        '
        Me.btnOK.AccessibleDescription = CType(resources.GetObject("btnOK.AccessibleDescription"), String)
        Me.btnOK.AccessibleName = CType(resources.GetObject("btnOK.AccessibleName"), String)
        Me.btnOK.Anchor = CType(resources.GetObject("btnOK.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.btnOK.BackgroundImage = CType(resources.GetObject("btnOK.BackgroundImage"), System.Drawing.Image)
        Me.btnOK.Dock = CType(resources.GetObject("btnOK.Dock"), System.Windows.Forms.DockStyle)
        Me.btnOK.Enabled = CType(resources.GetObject("btnOK.Enabled"), Boolean)
        Me.btnOK.FlatStyle = CType(resources.GetObject("btnOK.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.btnOK.Font = CType(resources.GetObject("btnOK.Font"), System.Drawing.Font)
        Me.btnOK.Image = CType(resources.GetObject("btnOK.Image"), System.Drawing.Image)
        Me.btnOK.ImageAlign = CType(resources.GetObject("btnOK.ImageAlign"), System.Drawing.ContentAlignment)
        Me.btnOK.ImageIndex = CType(resources.GetObject("btnOK.ImageIndex"), Integer)
        Me.btnOK.ImeMode = CType(resources.GetObject("btnOK.ImeMode"), System.Windows.Forms.ImeMode)
        Me.btnOK.Location = CType(resources.GetObject("btnOK.Location"), System.Drawing.Point)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.RightToLeft = CType(resources.GetObject("btnOK.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.btnOK.Size = CType(resources.GetObject("btnOK.Size"), System.Drawing.Size)
        Me.btnOK.TabIndex = CType(resources.GetObject("btnOK.TabIndex"), Integer)
        Me.btnOK.Text = resources.GetString("btnOK.Text")
        Me.btnOK.TextAlign = CType(resources.GetObject("btnOK.TextAlign"), System.Drawing.ContentAlignment)
        Me.btnOK.Visible = CType(resources.GetObject("btnOK.Visible"), Boolean)
        '
        'btnCancel
        '
        Me.btnCancel.AccessibleDescription = CType(resources.GetObject("btnCancel.AccessibleDescription"), String)
        Me.btnCancel.AccessibleName = CType(resources.GetObject("btnCancel.AccessibleName"), String)
        Me.btnCancel.Anchor = CType(resources.GetObject("btnCancel.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackgroundImage = CType(resources.GetObject("btnCancel.BackgroundImage"), System.Drawing.Image)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Dock = CType(resources.GetObject("btnCancel.Dock"), System.Windows.Forms.DockStyle)
        Me.btnCancel.Enabled = CType(resources.GetObject("btnCancel.Enabled"), Boolean)
        Me.btnCancel.FlatStyle = CType(resources.GetObject("btnCancel.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.btnCancel.Font = CType(resources.GetObject("btnCancel.Font"), System.Drawing.Font)
        Me.btnCancel.Image = CType(resources.GetObject("btnCancel.Image"), System.Drawing.Image)
        Me.btnCancel.ImageAlign = CType(resources.GetObject("btnCancel.ImageAlign"), System.Drawing.ContentAlignment)
        Me.btnCancel.ImageIndex = CType(resources.GetObject("btnCancel.ImageIndex"), Integer)
        Me.btnCancel.ImeMode = CType(resources.GetObject("btnCancel.ImeMode"), System.Windows.Forms.ImeMode)
        Me.btnCancel.Location = CType(resources.GetObject("btnCancel.Location"), System.Drawing.Point)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.RightToLeft = CType(resources.GetObject("btnCancel.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.btnCancel.Size = CType(resources.GetObject("btnCancel.Size"), System.Drawing.Size)
        Me.btnCancel.TabIndex = CType(resources.GetObject("btnCancel.TabIndex"), Integer)
        Me.btnCancel.Text = resources.GetString("btnCancel.Text")
        Me.btnCancel.TextAlign = CType(resources.GetObject("btnCancel.TextAlign"), System.Drawing.ContentAlignment)
        Me.btnCancel.Visible = CType(resources.GetObject("btnCancel.Visible"), Boolean)
        '
        'cmbCylinder
        '
        Me.cmbCylinder.AccessibleDescription = CType(resources.GetObject("cmbCylinder.AccessibleDescription"), String)
        Me.cmbCylinder.AccessibleName = CType(resources.GetObject("cmbCylinder.AccessibleName"), String)
        Me.cmbCylinder.Anchor = CType(resources.GetObject("cmbCylinder.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.cmbCylinder.BackgroundImage = CType(resources.GetObject("cmbCylinder.BackgroundImage"), System.Drawing.Image)
        Me.cmbCylinder.Dock = CType(resources.GetObject("cmbCylinder.Dock"), System.Windows.Forms.DockStyle)
        Me.cmbCylinder.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCylinder.Enabled = CType(resources.GetObject("cmbCylinder.Enabled"), Boolean)
        Me.cmbCylinder.Font = CType(resources.GetObject("cmbCylinder.Font"), System.Drawing.Font)
        Me.cmbCylinder.ImeMode = CType(resources.GetObject("cmbCylinder.ImeMode"), System.Windows.Forms.ImeMode)
        Me.cmbCylinder.IntegralHeight = CType(resources.GetObject("cmbCylinder.IntegralHeight"), Boolean)
        Me.cmbCylinder.ItemHeight = CType(resources.GetObject("cmbCylinder.ItemHeight"), Integer)
        Me.cmbCylinder.Location = CType(resources.GetObject("cmbCylinder.Location"), System.Drawing.Point)
        Me.cmbCylinder.MaxDropDownItems = CType(resources.GetObject("cmbCylinder.MaxDropDownItems"), Integer)
        Me.cmbCylinder.MaxLength = CType(resources.GetObject("cmbCylinder.MaxLength"), Integer)
        Me.cmbCylinder.Name = "cmbCylinder"
        Me.cmbCylinder.RightToLeft = CType(resources.GetObject("cmbCylinder.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.cmbCylinder.Size = CType(resources.GetObject("cmbCylinder.Size"), System.Drawing.Size)
        Me.cmbCylinder.TabIndex = CType(resources.GetObject("cmbCylinder.TabIndex"), Integer)
        Me.cmbCylinder.Text = resources.GetString("cmbCylinder.Text")
        Me.cmbCylinder.Visible = CType(resources.GetObject("cmbCylinder.Visible"), Boolean)
        '
        'btnApply
        '
        Me.btnApply.AccessibleDescription = CType(resources.GetObject("btnApply.AccessibleDescription"), String)
        Me.btnApply.AccessibleName = CType(resources.GetObject("btnApply.AccessibleName"), String)
        Me.btnApply.Anchor = CType(resources.GetObject("btnApply.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.btnApply.BackgroundImage = CType(resources.GetObject("btnApply.BackgroundImage"), System.Drawing.Image)
        Me.btnApply.Dock = CType(resources.GetObject("btnApply.Dock"), System.Windows.Forms.DockStyle)
        Me.btnApply.Enabled = CType(resources.GetObject("btnApply.Enabled"), Boolean)
        Me.btnApply.FlatStyle = CType(resources.GetObject("btnApply.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.btnApply.Font = CType(resources.GetObject("btnApply.Font"), System.Drawing.Font)
        Me.btnApply.Image = CType(resources.GetObject("btnApply.Image"), System.Drawing.Image)
        Me.btnApply.ImageAlign = CType(resources.GetObject("btnApply.ImageAlign"), System.Drawing.ContentAlignment)
        Me.btnApply.ImageIndex = CType(resources.GetObject("btnApply.ImageIndex"), Integer)
        Me.btnApply.ImeMode = CType(resources.GetObject("btnApply.ImeMode"), System.Windows.Forms.ImeMode)
        Me.btnApply.Location = CType(resources.GetObject("btnApply.Location"), System.Drawing.Point)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.RightToLeft = CType(resources.GetObject("btnApply.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.btnApply.Size = CType(resources.GetObject("btnApply.Size"), System.Drawing.Size)
        Me.btnApply.TabIndex = CType(resources.GetObject("btnApply.TabIndex"), Integer)
        Me.btnApply.Text = resources.GetString("btnApply.Text")
        Me.btnApply.TextAlign = CType(resources.GetObject("btnApply.TextAlign"), System.Drawing.ContentAlignment)
        Me.btnApply.Visible = CType(resources.GetObject("btnApply.Visible"), Boolean)
        '
        'frmSolenoid
        '
        Me.AcceptButton = Me.btnOK
        Me.AccessibleDescription = CType(resources.GetObject("$this.AccessibleDescription"), String)
        Me.AccessibleName = CType(resources.GetObject("$this.AccessibleName"), String)
        Me.Anchor = CType(resources.GetObject("$this.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.AutoScaleBaseSize = CType(resources.GetObject("$this.AutoScaleBaseSize"), System.Drawing.Size)
        Me.AutoScroll = CType(resources.GetObject("$this.AutoScroll"), Boolean)
        Me.AutoScrollMargin = CType(resources.GetObject("$this.AutoScrollMargin"), System.Drawing.Size)
        Me.AutoScrollMinSize = CType(resources.GetObject("$this.AutoScrollMinSize"), System.Drawing.Size)
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = CType(resources.GetObject("$this.ClientSize"), System.Drawing.Size)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnApply, Me.cmbCylinder, Me.btnOK, Me.btnCancel, Me.dgdSolenoid})
        Me.Dock = CType(resources.GetObject("$this.Dock"), System.Windows.Forms.DockStyle)
        Me.Enabled = CType(resources.GetObject("$this.Enabled"), Boolean)
        Me.Font = CType(resources.GetObject("$this.Font"), System.Drawing.Font)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.ImeMode = CType(resources.GetObject("$this.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Location = CType(resources.GetObject("$this.Location"), System.Drawing.Point)
        Me.MaximumSize = CType(resources.GetObject("$this.MaximumSize"), System.Drawing.Size)
        Me.MinimumSize = CType(resources.GetObject("$this.MinimumSize"), System.Drawing.Size)
        Me.Name = "frmSolenoid"
        Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = CType(resources.GetObject("$this.StartPosition"), System.Windows.Forms.FormStartPosition)
        Me.Text = resources.GetString("$this.Text")
        Me.Visible = CType(resources.GetObject("$this.Visible"), Boolean)
        CType(Me.dgdSolenoid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class
