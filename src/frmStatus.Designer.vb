<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmStatus
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents lblCal As Label
    Friend WithEvents tmrInverse As System.Windows.Forms.Timer
    Friend WithEvents lvwCal As System.Windows.Forms.ListView
    Friend WithEvents lvwBump As System.Windows.Forms.ListView
    Friend WithEvents lblBump As System.Windows.Forms.Label
    Friend WithEvents cNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents cSerialNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents cUserID As System.Windows.Forms.ColumnHeader
    Friend WithEvents cFail As System.Windows.Forms.ColumnHeader
    Friend WithEvents bNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents bSerialNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents bUserID As System.Windows.Forms.ColumnHeader
    Friend WithEvents bFail As System.Windows.Forms.ColumnHeader
    Friend WithEvents pnlBump As System.Windows.Forms.Panel
    Friend WithEvents pnlCal As System.Windows.Forms.Panel
    Friend WithEvents lblHintCal As Label

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmStatus))
        Me.btnOK = New System.Windows.Forms.Button
        Me.lblCal = New System.Windows.Forms.Label
        Me.tmrInverse = New System.Windows.Forms.Timer(Me.components)
        Me.lvwCal = New System.Windows.Forms.ListView
        Me.cNo = New System.Windows.Forms.ColumnHeader
        Me.cSerialNo = New System.Windows.Forms.ColumnHeader
        Me.cUserID = New System.Windows.Forms.ColumnHeader
        Me.cFail = New System.Windows.Forms.ColumnHeader
        Me.lvwBump = New System.Windows.Forms.ListView
        Me.bNo = New System.Windows.Forms.ColumnHeader
        Me.bSerialNo = New System.Windows.Forms.ColumnHeader
        Me.bUserID = New System.Windows.Forms.ColumnHeader
        Me.bFail = New System.Windows.Forms.ColumnHeader
        Me.lblBump = New System.Windows.Forms.Label
        Me.pnlBump = New System.Windows.Forms.Panel
        Me.pnlCal = New System.Windows.Forms.Panel
        Me.lblHintCal = New System.Windows.Forms.Label
        Me.pnlBump.SuspendLayout()
        Me.pnlCal.SuspendLayout()
        Me.SuspendLayout()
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
        'lblCal
        '
        Me.lblCal.AccessibleDescription = CType(resources.GetObject("lblCal.AccessibleDescription"), String)
        Me.lblCal.AccessibleName = CType(resources.GetObject("lblCal.AccessibleName"), String)
        Me.lblCal.Anchor = CType(resources.GetObject("lblCal.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblCal.AutoSize = CType(resources.GetObject("lblCal.AutoSize"), Boolean)
        Me.lblCal.BackColor = System.Drawing.Color.LawnGreen
        Me.lblCal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblCal.Dock = CType(resources.GetObject("lblCal.Dock"), System.Windows.Forms.DockStyle)
        Me.lblCal.Enabled = CType(resources.GetObject("lblCal.Enabled"), Boolean)
        Me.lblCal.Font = CType(resources.GetObject("lblCal.Font"), System.Drawing.Font)
        Me.lblCal.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.lblCal.Image = CType(resources.GetObject("lblCal.Image"), System.Drawing.Image)
        Me.lblCal.ImageAlign = CType(resources.GetObject("lblCal.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblCal.ImageIndex = CType(resources.GetObject("lblCal.ImageIndex"), Integer)
        Me.lblCal.ImeMode = CType(resources.GetObject("lblCal.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblCal.Location = CType(resources.GetObject("lblCal.Location"), System.Drawing.Point)
        Me.lblCal.Name = "lblCal"
        Me.lblCal.RightToLeft = CType(resources.GetObject("lblCal.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblCal.Size = CType(resources.GetObject("lblCal.Size"), System.Drawing.Size)
        Me.lblCal.TabIndex = CType(resources.GetObject("lblCal.TabIndex"), Integer)
        Me.lblCal.Text = resources.GetString("lblCal.Text")
        Me.lblCal.TextAlign = CType(resources.GetObject("lblCal.TextAlign"), System.Drawing.ContentAlignment)
        Me.lblCal.Visible = CType(resources.GetObject("lblCal.Visible"), Boolean)
        '
        'tmrInverse
        '
        Me.tmrInverse.Enabled = True
        Me.tmrInverse.Interval = 800
        '
        'lvwCal
        '
        Me.lvwCal.AccessibleDescription = CType(resources.GetObject("lvwCal.AccessibleDescription"), String)
        Me.lvwCal.AccessibleName = CType(resources.GetObject("lvwCal.AccessibleName"), String)
        Me.lvwCal.Alignment = CType(resources.GetObject("lvwCal.Alignment"), System.Windows.Forms.ListViewAlignment)
        Me.lvwCal.Anchor = CType(resources.GetObject("lvwCal.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lvwCal.BackgroundImage = CType(resources.GetObject("lvwCal.BackgroundImage"), System.Drawing.Image)
        Me.lvwCal.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.cNo, Me.cSerialNo, Me.cUserID, Me.cFail})
        Me.lvwCal.Dock = CType(resources.GetObject("lvwCal.Dock"), System.Windows.Forms.DockStyle)
        Me.lvwCal.Enabled = CType(resources.GetObject("lvwCal.Enabled"), Boolean)
        Me.lvwCal.Font = CType(resources.GetObject("lvwCal.Font"), System.Drawing.Font)
        Me.lvwCal.FullRowSelect = True
        Me.lvwCal.GridLines = True
        Me.lvwCal.ImeMode = CType(resources.GetObject("lvwCal.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lvwCal.LabelWrap = CType(resources.GetObject("lvwCal.LabelWrap"), Boolean)
        Me.lvwCal.Location = CType(resources.GetObject("lvwCal.Location"), System.Drawing.Point)
        Me.lvwCal.MultiSelect = False
        Me.lvwCal.Name = "lvwCal"
        Me.lvwCal.RightToLeft = CType(resources.GetObject("lvwCal.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lvwCal.Size = CType(resources.GetObject("lvwCal.Size"), System.Drawing.Size)
        Me.lvwCal.TabIndex = CType(resources.GetObject("lvwCal.TabIndex"), Integer)
        Me.lvwCal.Text = resources.GetString("lvwCal.Text")
        Me.lvwCal.View = System.Windows.Forms.View.Details
        Me.lvwCal.Visible = CType(resources.GetObject("lvwCal.Visible"), Boolean)
        '
        'cNo
        '
        Me.cNo.Text = resources.GetString("cNo.Text")
        Me.cNo.TextAlign = CType(resources.GetObject("cNo.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.cNo.Width = CType(resources.GetObject("cNo.Width"), Integer)
        '
        'cSerialNo
        '
        Me.cSerialNo.Text = resources.GetString("cSerialNo.Text")
        Me.cSerialNo.TextAlign = CType(resources.GetObject("cSerialNo.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.cSerialNo.Width = CType(resources.GetObject("cSerialNo.Width"), Integer)
        '
        'cUserID
        '
        Me.cUserID.Text = resources.GetString("cUserID.Text")
        Me.cUserID.TextAlign = CType(resources.GetObject("cUserID.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.cUserID.Width = CType(resources.GetObject("cUserID.Width"), Integer)
        '
        'cFail
        '
        Me.cFail.Text = resources.GetString("cFail.Text")
        Me.cFail.TextAlign = CType(resources.GetObject("cFail.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.cFail.Width = CType(resources.GetObject("cFail.Width"), Integer)
        '
        'lvwBump
        '
        Me.lvwBump.AccessibleDescription = CType(resources.GetObject("lvwBump.AccessibleDescription"), String)
        Me.lvwBump.AccessibleName = CType(resources.GetObject("lvwBump.AccessibleName"), String)
        Me.lvwBump.Alignment = CType(resources.GetObject("lvwBump.Alignment"), System.Windows.Forms.ListViewAlignment)
        Me.lvwBump.Anchor = CType(resources.GetObject("lvwBump.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lvwBump.BackgroundImage = CType(resources.GetObject("lvwBump.BackgroundImage"), System.Drawing.Image)
        Me.lvwBump.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.bNo, Me.bSerialNo, Me.bUserID, Me.bFail})
        Me.lvwBump.Dock = CType(resources.GetObject("lvwBump.Dock"), System.Windows.Forms.DockStyle)
        Me.lvwBump.Enabled = CType(resources.GetObject("lvwBump.Enabled"), Boolean)
        Me.lvwBump.Font = CType(resources.GetObject("lvwBump.Font"), System.Drawing.Font)
        Me.lvwBump.FullRowSelect = True
        Me.lvwBump.GridLines = True
        Me.lvwBump.ImeMode = CType(resources.GetObject("lvwBump.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lvwBump.LabelWrap = CType(resources.GetObject("lvwBump.LabelWrap"), Boolean)
        Me.lvwBump.Location = CType(resources.GetObject("lvwBump.Location"), System.Drawing.Point)
        Me.lvwBump.MultiSelect = False
        Me.lvwBump.Name = "lvwBump"
        Me.lvwBump.RightToLeft = CType(resources.GetObject("lvwBump.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lvwBump.Size = CType(resources.GetObject("lvwBump.Size"), System.Drawing.Size)
        Me.lvwBump.TabIndex = CType(resources.GetObject("lvwBump.TabIndex"), Integer)
        Me.lvwBump.Text = resources.GetString("lvwBump.Text")
        Me.lvwBump.View = System.Windows.Forms.View.Details
        Me.lvwBump.Visible = CType(resources.GetObject("lvwBump.Visible"), Boolean)
        '
        'bNo
        '
        Me.bNo.Text = resources.GetString("bNo.Text")
        Me.bNo.TextAlign = CType(resources.GetObject("bNo.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.bNo.Width = CType(resources.GetObject("bNo.Width"), Integer)
        '
        'bSerialNo
        '
        Me.bSerialNo.Text = resources.GetString("bSerialNo.Text")
        Me.bSerialNo.TextAlign = CType(resources.GetObject("bSerialNo.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.bSerialNo.Width = CType(resources.GetObject("bSerialNo.Width"), Integer)
        '
        'bUserID
        '
        Me.bUserID.Text = resources.GetString("bUserID.Text")
        Me.bUserID.TextAlign = CType(resources.GetObject("bUserID.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.bUserID.Width = CType(resources.GetObject("bUserID.Width"), Integer)
        '
        'bFail
        '
        Me.bFail.Text = resources.GetString("bFail.Text")
        Me.bFail.TextAlign = CType(resources.GetObject("bFail.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.bFail.Width = CType(resources.GetObject("bFail.Width"), Integer)
        '
        'lblBump
        '
        Me.lblBump.AccessibleDescription = CType(resources.GetObject("lblBump.AccessibleDescription"), String)
        Me.lblBump.AccessibleName = CType(resources.GetObject("lblBump.AccessibleName"), String)
        Me.lblBump.Anchor = CType(resources.GetObject("lblBump.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblBump.AutoSize = CType(resources.GetObject("lblBump.AutoSize"), Boolean)
        Me.lblBump.BackColor = System.Drawing.Color.LawnGreen
        Me.lblBump.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblBump.Dock = CType(resources.GetObject("lblBump.Dock"), System.Windows.Forms.DockStyle)
        Me.lblBump.Enabled = CType(resources.GetObject("lblBump.Enabled"), Boolean)
        Me.lblBump.Font = CType(resources.GetObject("lblBump.Font"), System.Drawing.Font)
        Me.lblBump.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.lblBump.Image = CType(resources.GetObject("lblBump.Image"), System.Drawing.Image)
        Me.lblBump.ImageAlign = CType(resources.GetObject("lblBump.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblBump.ImageIndex = CType(resources.GetObject("lblBump.ImageIndex"), Integer)
        Me.lblBump.ImeMode = CType(resources.GetObject("lblBump.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblBump.Location = CType(resources.GetObject("lblBump.Location"), System.Drawing.Point)
        Me.lblBump.Name = "lblBump"
        Me.lblBump.RightToLeft = CType(resources.GetObject("lblBump.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblBump.Size = CType(resources.GetObject("lblBump.Size"), System.Drawing.Size)
        Me.lblBump.TabIndex = CType(resources.GetObject("lblBump.TabIndex"), Integer)
        Me.lblBump.Text = resources.GetString("lblBump.Text")
        Me.lblBump.TextAlign = CType(resources.GetObject("lblBump.TextAlign"), System.Drawing.ContentAlignment)
        Me.lblBump.Visible = CType(resources.GetObject("lblBump.Visible"), Boolean)
        '
        'pnlBump
        '
        Me.pnlBump.AccessibleDescription = CType(resources.GetObject("pnlBump.AccessibleDescription"), String)
        Me.pnlBump.AccessibleName = CType(resources.GetObject("pnlBump.AccessibleName"), String)
        Me.pnlBump.Anchor = CType(resources.GetObject("pnlBump.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.pnlBump.AutoScroll = CType(resources.GetObject("pnlBump.AutoScroll"), Boolean)
        Me.pnlBump.AutoScrollMargin = CType(resources.GetObject("pnlBump.AutoScrollMargin"), System.Drawing.Size)
        Me.pnlBump.AutoScrollMinSize = CType(resources.GetObject("pnlBump.AutoScrollMinSize"), System.Drawing.Size)
        Me.pnlBump.BackgroundImage = CType(resources.GetObject("pnlBump.BackgroundImage"), System.Drawing.Image)
        Me.pnlBump.Controls.AddRange(New System.Windows.Forms.Control() {Me.lvwBump, Me.lblBump})
        Me.pnlBump.Dock = CType(resources.GetObject("pnlBump.Dock"), System.Windows.Forms.DockStyle)
        Me.pnlBump.Enabled = CType(resources.GetObject("pnlBump.Enabled"), Boolean)
        Me.pnlBump.Font = CType(resources.GetObject("pnlBump.Font"), System.Drawing.Font)
        Me.pnlBump.ImeMode = CType(resources.GetObject("pnlBump.ImeMode"), System.Windows.Forms.ImeMode)
        Me.pnlBump.Location = CType(resources.GetObject("pnlBump.Location"), System.Drawing.Point)
        Me.pnlBump.Name = "pnlBump"
        Me.pnlBump.RightToLeft = CType(resources.GetObject("pnlBump.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.pnlBump.Size = CType(resources.GetObject("pnlBump.Size"), System.Drawing.Size)
        Me.pnlBump.TabIndex = CType(resources.GetObject("pnlBump.TabIndex"), Integer)
        Me.pnlBump.Text = resources.GetString("pnlBump.Text")
        Me.pnlBump.Visible = CType(resources.GetObject("pnlBump.Visible"), Boolean)
        '
        'pnlCal
        '
        Me.pnlCal.AccessibleDescription = CType(resources.GetObject("pnlCal.AccessibleDescription"), String)
        Me.pnlCal.AccessibleName = CType(resources.GetObject("pnlCal.AccessibleName"), String)
        Me.pnlCal.Anchor = CType(resources.GetObject("pnlCal.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.pnlCal.AutoScroll = CType(resources.GetObject("pnlCal.AutoScroll"), Boolean)
        Me.pnlCal.AutoScrollMargin = CType(resources.GetObject("pnlCal.AutoScrollMargin"), System.Drawing.Size)
        Me.pnlCal.AutoScrollMinSize = CType(resources.GetObject("pnlCal.AutoScrollMinSize"), System.Drawing.Size)
        Me.pnlCal.BackgroundImage = CType(resources.GetObject("pnlCal.BackgroundImage"), System.Drawing.Image)
        Me.pnlCal.Controls.AddRange(New System.Windows.Forms.Control() {Me.lvwCal, Me.lblCal})
        Me.pnlCal.Dock = CType(resources.GetObject("pnlCal.Dock"), System.Windows.Forms.DockStyle)
        Me.pnlCal.Enabled = CType(resources.GetObject("pnlCal.Enabled"), Boolean)
        Me.pnlCal.Font = CType(resources.GetObject("pnlCal.Font"), System.Drawing.Font)
        Me.pnlCal.ImeMode = CType(resources.GetObject("pnlCal.ImeMode"), System.Windows.Forms.ImeMode)
        Me.pnlCal.Location = CType(resources.GetObject("pnlCal.Location"), System.Drawing.Point)
        Me.pnlCal.Name = "pnlCal"
        Me.pnlCal.RightToLeft = CType(resources.GetObject("pnlCal.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.pnlCal.Size = CType(resources.GetObject("pnlCal.Size"), System.Drawing.Size)
        Me.pnlCal.TabIndex = CType(resources.GetObject("pnlCal.TabIndex"), Integer)
        Me.pnlCal.Text = resources.GetString("pnlCal.Text")
        Me.pnlCal.Visible = CType(resources.GetObject("pnlCal.Visible"), Boolean)
        '
        'lblHintCal
        '
        Me.lblHintCal.AccessibleDescription = CType(resources.GetObject("lblHintCal.AccessibleDescription"), String)
        Me.lblHintCal.AccessibleName = CType(resources.GetObject("lblHintCal.AccessibleName"), String)
        Me.lblHintCal.Anchor = CType(resources.GetObject("lblHintCal.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblHintCal.AutoSize = CType(resources.GetObject("lblHintCal.AutoSize"), Boolean)
        Me.lblHintCal.Dock = CType(resources.GetObject("lblHintCal.Dock"), System.Windows.Forms.DockStyle)
        Me.lblHintCal.Enabled = CType(resources.GetObject("lblHintCal.Enabled"), Boolean)
        Me.lblHintCal.Font = CType(resources.GetObject("lblHintCal.Font"), System.Drawing.Font)
        Me.lblHintCal.Image = CType(resources.GetObject("lblHintCal.Image"), System.Drawing.Image)
        Me.lblHintCal.ImageAlign = CType(resources.GetObject("lblHintCal.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblHintCal.ImageIndex = CType(resources.GetObject("lblHintCal.ImageIndex"), Integer)
        Me.lblHintCal.ImeMode = CType(resources.GetObject("lblHintCal.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblHintCal.Location = CType(resources.GetObject("lblHintCal.Location"), System.Drawing.Point)
        Me.lblHintCal.Name = "lblHintCal"
        Me.lblHintCal.RightToLeft = CType(resources.GetObject("lblHintCal.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblHintCal.Size = CType(resources.GetObject("lblHintCal.Size"), System.Drawing.Size)
        Me.lblHintCal.TabIndex = CType(resources.GetObject("lblHintCal.TabIndex"), Integer)
        Me.lblHintCal.Text = resources.GetString("lblHintCal.Text")
        Me.lblHintCal.TextAlign = CType(resources.GetObject("lblHintCal.TextAlign"), System.Drawing.ContentAlignment)
        Me.lblHintCal.Visible = CType(resources.GetObject("lblHintCal.Visible"), Boolean)
        '
        'frmStatus
        '
        Me.AccessibleDescription = CType(resources.GetObject("$this.AccessibleDescription"), String)
        Me.AccessibleName = CType(resources.GetObject("$this.AccessibleName"), String)
        Me.Anchor = CType(resources.GetObject("$this.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.AutoScaleBaseSize = CType(resources.GetObject("$this.AutoScaleBaseSize"), System.Drawing.Size)
        Me.AutoScroll = CType(resources.GetObject("$this.AutoScroll"), Boolean)
        Me.AutoScrollMargin = CType(resources.GetObject("$this.AutoScrollMargin"), System.Drawing.Size)
        Me.AutoScrollMinSize = CType(resources.GetObject("$this.AutoScrollMinSize"), System.Drawing.Size)
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = CType(resources.GetObject("$this.ClientSize"), System.Drawing.Size)
        Me.ControlBox = False
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblHintCal, Me.pnlCal, Me.pnlBump, Me.btnOK})
        Me.Dock = CType(resources.GetObject("$this.Dock"), System.Windows.Forms.DockStyle)
        Me.Enabled = CType(resources.GetObject("$this.Enabled"), Boolean)
        Me.Font = CType(resources.GetObject("$this.Font"), System.Drawing.Font)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.ImeMode = CType(resources.GetObject("$this.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Location = CType(resources.GetObject("$this.Location"), System.Drawing.Point)
        Me.MaximumSize = CType(resources.GetObject("$this.MaximumSize"), System.Drawing.Size)
        Me.MinimumSize = CType(resources.GetObject("$this.MinimumSize"), System.Drawing.Size)
        Me.Name = "frmStatus"
        Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ShowInTaskbar = False
        Me.StartPosition = CType(resources.GetObject("$this.StartPosition"), System.Windows.Forms.FormStartPosition)
        Me.Text = resources.GetString("$this.Text")
        Me.Visible = CType(resources.GetObject("$this.Visible"), Boolean)
        Me.pnlBump.ResumeLayout(False)
        Me.pnlCal.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
