<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCylinder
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
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents lvwCylinder As System.Windows.Forms.ListView
    Friend WithEvents chdCylinderNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdLotNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdName As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdBump As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnEdit As System.Windows.Forms.Button
    Friend WithEvents btnNew As System.Windows.Forms.Button
    Friend WithEvents chdCalibration As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents chdSolenoid As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdExpiration As System.Windows.Forms.ColumnHeader

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmCylinder))
        Me.btnClose = New System.Windows.Forms.Button()
        Me.lvwCylinder = New System.Windows.Forms.ListView()
        Me.chdCylinderNo = New System.Windows.Forms.ColumnHeader()
        Me.chdName = New System.Windows.Forms.ColumnHeader()
        Me.chdBump = New System.Windows.Forms.ColumnHeader()
        Me.chdCalibration = New System.Windows.Forms.ColumnHeader()
        Me.chdLotNo = New System.Windows.Forms.ColumnHeader()
        Me.chdExpiration = New System.Windows.Forms.ColumnHeader()
        Me.chdSolenoid = New System.Windows.Forms.ColumnHeader()
        Me.btnEdit = New System.Windows.Forms.Button()
        Me.btnNew = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btnClose
        '
        Me.btnClose.AccessibleDescription = CType(resources.GetObject("btnClose.AccessibleDescription"), String)
        Me.btnClose.AccessibleName = CType(resources.GetObject("btnClose.AccessibleName"), String)
        Me.btnClose.Anchor = CType(resources.GetObject("btnClose.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.btnClose.BackgroundImage = CType(resources.GetObject("btnClose.BackgroundImage"), System.Drawing.Image)
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Dock = CType(resources.GetObject("btnClose.Dock"), System.Windows.Forms.DockStyle)
        Me.btnClose.Enabled = CType(resources.GetObject("btnClose.Enabled"), Boolean)
        Me.btnClose.FlatStyle = CType(resources.GetObject("btnClose.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.btnClose.Font = CType(resources.GetObject("btnClose.Font"), System.Drawing.Font)
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.ImageAlign = CType(resources.GetObject("btnClose.ImageAlign"), System.Drawing.ContentAlignment)
        Me.btnClose.ImageIndex = CType(resources.GetObject("btnClose.ImageIndex"), Integer)
        Me.btnClose.ImeMode = CType(resources.GetObject("btnClose.ImeMode"), System.Windows.Forms.ImeMode)
        Me.btnClose.Location = CType(resources.GetObject("btnClose.Location"), System.Drawing.Point)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.RightToLeft = CType(resources.GetObject("btnClose.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.btnClose.Size = CType(resources.GetObject("btnClose.Size"), System.Drawing.Size)
        Me.btnClose.TabIndex = CType(resources.GetObject("btnClose.TabIndex"), Integer)
        Me.btnClose.Text = resources.GetString("btnClose.Text")
        Me.btnClose.TextAlign = CType(resources.GetObject("btnClose.TextAlign"), System.Drawing.ContentAlignment)
        Me.btnClose.Visible = CType(resources.GetObject("btnClose.Visible"), Boolean)
        '
        'lvwCylinder
        '
        Me.lvwCylinder.AccessibleDescription = CType(resources.GetObject("lvwCylinder.AccessibleDescription"), String)
        Me.lvwCylinder.AccessibleName = CType(resources.GetObject("lvwCylinder.AccessibleName"), String)
        Me.lvwCylinder.Alignment = CType(resources.GetObject("lvwCylinder.Alignment"), System.Windows.Forms.ListViewAlignment)
        Me.lvwCylinder.Anchor = CType(resources.GetObject("lvwCylinder.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lvwCylinder.BackgroundImage = CType(resources.GetObject("lvwCylinder.BackgroundImage"), System.Drawing.Image)
        Me.lvwCylinder.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chdCylinderNo, Me.chdName, Me.chdBump, Me.chdCalibration, Me.chdLotNo, Me.chdExpiration, Me.chdSolenoid})
        Me.lvwCylinder.Dock = CType(resources.GetObject("lvwCylinder.Dock"), System.Windows.Forms.DockStyle)
        Me.lvwCylinder.Enabled = CType(resources.GetObject("lvwCylinder.Enabled"), Boolean)
        Me.lvwCylinder.Font = CType(resources.GetObject("lvwCylinder.Font"), System.Drawing.Font)
        Me.lvwCylinder.FullRowSelect = True
        Me.lvwCylinder.GridLines = True
        Me.lvwCylinder.HideSelection = False
        Me.lvwCylinder.ImeMode = CType(resources.GetObject("lvwCylinder.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lvwCylinder.LabelWrap = CType(resources.GetObject("lvwCylinder.LabelWrap"), Boolean)
        Me.lvwCylinder.Location = CType(resources.GetObject("lvwCylinder.Location"), System.Drawing.Point)
        Me.lvwCylinder.MultiSelect = False
        Me.lvwCylinder.Name = "lvwCylinder"
        Me.lvwCylinder.RightToLeft = CType(resources.GetObject("lvwCylinder.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lvwCylinder.Size = CType(resources.GetObject("lvwCylinder.Size"), System.Drawing.Size)
        Me.lvwCylinder.TabIndex = CType(resources.GetObject("lvwCylinder.TabIndex"), Integer)
        Me.lvwCylinder.Text = resources.GetString("lvwCylinder.Text")
        Me.lvwCylinder.View = System.Windows.Forms.View.Details
        Me.lvwCylinder.Visible = CType(resources.GetObject("lvwCylinder.Visible"), Boolean)
        '
        'chdCylinderNo
        '
        Me.chdCylinderNo.Text = resources.GetString("chdCylinderNo.Text")
        Me.chdCylinderNo.TextAlign = CType(resources.GetObject("chdCylinderNo.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.chdCylinderNo.Width = CType(resources.GetObject("chdCylinderNo.Width"), Integer)
        '
        'chdName
        '
        Me.chdName.Text = resources.GetString("chdName.Text")
        Me.chdName.TextAlign = CType(resources.GetObject("chdName.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.chdName.Width = CType(resources.GetObject("chdName.Width"), Integer)
        '
        'chdBump
        '
        Me.chdBump.Text = resources.GetString("chdBump.Text")
        Me.chdBump.TextAlign = CType(resources.GetObject("chdBump.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.chdBump.Width = CType(resources.GetObject("chdBump.Width"), Integer)
        '
        'chdCalibration
        '
        Me.chdCalibration.Text = resources.GetString("chdCalibration.Text")
        Me.chdCalibration.TextAlign = CType(resources.GetObject("chdCalibration.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.chdCalibration.Width = CType(resources.GetObject("chdCalibration.Width"), Integer)
        '
        'chdLotNo
        '
        Me.chdLotNo.Text = resources.GetString("chdLotNo.Text")
        Me.chdLotNo.TextAlign = CType(resources.GetObject("chdLotNo.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.chdLotNo.Width = CType(resources.GetObject("chdLotNo.Width"), Integer)
        '
        'chdExpiration
        '
        Me.chdExpiration.Text = resources.GetString("chdExpiration.Text")
        Me.chdExpiration.TextAlign = CType(resources.GetObject("chdExpiration.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.chdExpiration.Width = CType(resources.GetObject("chdExpiration.Width"), Integer)
        '
        'chdSolenoid
        '
        Me.chdSolenoid.Text = resources.GetString("chdSolenoid.Text")
        Me.chdSolenoid.TextAlign = CType(resources.GetObject("chdSolenoid.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.chdSolenoid.Width = CType(resources.GetObject("chdSolenoid.Width"), Integer)
        '
        'btnEdit
        '
        Me.btnEdit.AccessibleDescription = CType(resources.GetObject("btnEdit.AccessibleDescription"), String)
        Me.btnEdit.AccessibleName = CType(resources.GetObject("btnEdit.AccessibleName"), String)
        Me.btnEdit.Anchor = CType(resources.GetObject("btnEdit.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.btnEdit.BackgroundImage = CType(resources.GetObject("btnEdit.BackgroundImage"), System.Drawing.Image)
        Me.btnEdit.Dock = CType(resources.GetObject("btnEdit.Dock"), System.Windows.Forms.DockStyle)
        Me.btnEdit.Enabled = CType(resources.GetObject("btnEdit.Enabled"), Boolean)
        Me.btnEdit.FlatStyle = CType(resources.GetObject("btnEdit.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.btnEdit.Font = CType(resources.GetObject("btnEdit.Font"), System.Drawing.Font)
        Me.btnEdit.Image = CType(resources.GetObject("btnEdit.Image"), System.Drawing.Image)
        Me.btnEdit.ImageAlign = CType(resources.GetObject("btnEdit.ImageAlign"), System.Drawing.ContentAlignment)
        Me.btnEdit.ImageIndex = CType(resources.GetObject("btnEdit.ImageIndex"), Integer)
        Me.btnEdit.ImeMode = CType(resources.GetObject("btnEdit.ImeMode"), System.Windows.Forms.ImeMode)
        Me.btnEdit.Location = CType(resources.GetObject("btnEdit.Location"), System.Drawing.Point)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.RightToLeft = CType(resources.GetObject("btnEdit.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.btnEdit.Size = CType(resources.GetObject("btnEdit.Size"), System.Drawing.Size)
        Me.btnEdit.TabIndex = CType(resources.GetObject("btnEdit.TabIndex"), Integer)
        Me.btnEdit.Text = resources.GetString("btnEdit.Text")
        Me.btnEdit.TextAlign = CType(resources.GetObject("btnEdit.TextAlign"), System.Drawing.ContentAlignment)
        Me.btnEdit.Visible = CType(resources.GetObject("btnEdit.Visible"), Boolean)
        '
        'btnNew
        '
        Me.btnNew.AccessibleDescription = CType(resources.GetObject("btnNew.AccessibleDescription"), String)
        Me.btnNew.AccessibleName = CType(resources.GetObject("btnNew.AccessibleName"), String)
        Me.btnNew.Anchor = CType(resources.GetObject("btnNew.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.btnNew.BackgroundImage = CType(resources.GetObject("btnNew.BackgroundImage"), System.Drawing.Image)
        Me.btnNew.Dock = CType(resources.GetObject("btnNew.Dock"), System.Windows.Forms.DockStyle)
        Me.btnNew.Enabled = CType(resources.GetObject("btnNew.Enabled"), Boolean)
        Me.btnNew.FlatStyle = CType(resources.GetObject("btnNew.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.btnNew.Font = CType(resources.GetObject("btnNew.Font"), System.Drawing.Font)
        Me.btnNew.Image = CType(resources.GetObject("btnNew.Image"), System.Drawing.Image)
        Me.btnNew.ImageAlign = CType(resources.GetObject("btnNew.ImageAlign"), System.Drawing.ContentAlignment)
        Me.btnNew.ImageIndex = CType(resources.GetObject("btnNew.ImageIndex"), Integer)
        Me.btnNew.ImeMode = CType(resources.GetObject("btnNew.ImeMode"), System.Windows.Forms.ImeMode)
        Me.btnNew.Location = CType(resources.GetObject("btnNew.Location"), System.Drawing.Point)
        Me.btnNew.Name = "btnNew"
        Me.btnNew.RightToLeft = CType(resources.GetObject("btnNew.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.btnNew.Size = CType(resources.GetObject("btnNew.Size"), System.Drawing.Size)
        Me.btnNew.TabIndex = CType(resources.GetObject("btnNew.TabIndex"), Integer)
        Me.btnNew.Text = resources.GetString("btnNew.Text")
        Me.btnNew.TextAlign = CType(resources.GetObject("btnNew.TextAlign"), System.Drawing.ContentAlignment)
        Me.btnNew.Visible = CType(resources.GetObject("btnNew.Visible"), Boolean)
        '
        'btnDelete
        '
        Me.btnDelete.AccessibleDescription = CType(resources.GetObject("btnDelete.AccessibleDescription"), String)
        Me.btnDelete.AccessibleName = CType(resources.GetObject("btnDelete.AccessibleName"), String)
        Me.btnDelete.Anchor = CType(resources.GetObject("btnDelete.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.btnDelete.BackgroundImage = CType(resources.GetObject("btnDelete.BackgroundImage"), System.Drawing.Image)
        Me.btnDelete.Dock = CType(resources.GetObject("btnDelete.Dock"), System.Windows.Forms.DockStyle)
        Me.btnDelete.Enabled = CType(resources.GetObject("btnDelete.Enabled"), Boolean)
        Me.btnDelete.FlatStyle = CType(resources.GetObject("btnDelete.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.btnDelete.Font = CType(resources.GetObject("btnDelete.Font"), System.Drawing.Font)
        Me.btnDelete.Image = CType(resources.GetObject("btnDelete.Image"), System.Drawing.Image)
        Me.btnDelete.ImageAlign = CType(resources.GetObject("btnDelete.ImageAlign"), System.Drawing.ContentAlignment)
        Me.btnDelete.ImageIndex = CType(resources.GetObject("btnDelete.ImageIndex"), Integer)
        Me.btnDelete.ImeMode = CType(resources.GetObject("btnDelete.ImeMode"), System.Windows.Forms.ImeMode)
        Me.btnDelete.Location = CType(resources.GetObject("btnDelete.Location"), System.Drawing.Point)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.RightToLeft = CType(resources.GetObject("btnDelete.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.btnDelete.Size = CType(resources.GetObject("btnDelete.Size"), System.Drawing.Size)
        Me.btnDelete.TabIndex = CType(resources.GetObject("btnDelete.TabIndex"), Integer)
        Me.btnDelete.Text = resources.GetString("btnDelete.Text")
        Me.btnDelete.TextAlign = CType(resources.GetObject("btnDelete.TextAlign"), System.Drawing.ContentAlignment)
        Me.btnDelete.Visible = CType(resources.GetObject("btnDelete.Visible"), Boolean)
        '
        'frmCylinder
        '
        Me.AccessibleDescription = CType(resources.GetObject("$this.AccessibleDescription"), String)
        Me.AccessibleName = CType(resources.GetObject("$this.AccessibleName"), String)
        Me.Anchor = CType(resources.GetObject("$this.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.AutoScaleBaseSize = CType(resources.GetObject("$this.AutoScaleBaseSize"), System.Drawing.Size)
        Me.AutoScroll = CType(resources.GetObject("$this.AutoScroll"), Boolean)
        Me.AutoScrollMargin = CType(resources.GetObject("$this.AutoScrollMargin"), System.Drawing.Size)
        Me.AutoScrollMinSize = CType(resources.GetObject("$this.AutoScrollMinSize"), System.Drawing.Size)
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.CancelButton = Me.btnClose
        Me.ClientSize = CType(resources.GetObject("$this.ClientSize"), System.Drawing.Size)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lvwCylinder, Me.btnEdit, Me.btnClose, Me.btnNew, Me.btnDelete})
        Me.Dock = CType(resources.GetObject("$this.Dock"), System.Windows.Forms.DockStyle)
        Me.Enabled = CType(resources.GetObject("$this.Enabled"), Boolean)
        Me.Font = CType(resources.GetObject("$this.Font"), System.Drawing.Font)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.ImeMode = CType(resources.GetObject("$this.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Location = CType(resources.GetObject("$this.Location"), System.Drawing.Point)
        Me.MaximumSize = CType(resources.GetObject("$this.MaximumSize"), System.Drawing.Size)
        Me.MinimumSize = CType(resources.GetObject("$this.MinimumSize"), System.Drawing.Size)
        Me.Name = "frmCylinder"
        Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = CType(resources.GetObject("$this.StartPosition"), System.Windows.Forms.FormStartPosition)
        Me.Text = resources.GetString("$this.Text")
        Me.Visible = CType(resources.GetObject("$this.Visible"), Boolean)
        Me.ResumeLayout(False)

    End Sub

End Class
