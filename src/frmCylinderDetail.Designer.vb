Partial Class frmCylinderDetail
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents dtpExperation As System.Windows.Forms.DateTimePicker
    Friend WithEvents txtLotNo As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkBump As System.Windows.Forms.CheckBox
    Friend WithEvents dgdGas As System.Windows.Forms.DataGrid
    Friend WithEvents chkCalibration As System.Windows.Forms.CheckBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cmbGas As System.Windows.Forms.ComboBox
    Friend WithEvents cmbPreDefineCylinder As System.Windows.Forms.ComboBox
    Friend WithEvents pnlCylinderDetail As System.Windows.Forms.Panel

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmCylinderDetail))
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.dtpExperation = New System.Windows.Forms.DateTimePicker()
        Me.txtLotNo = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.chkBump = New System.Windows.Forms.CheckBox()
        Me.dgdGas = New System.Windows.Forms.DataGrid()
        Me.chkCalibration = New System.Windows.Forms.CheckBox()
        Me.cmbPreDefineCylinder = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cmbGas = New System.Windows.Forms.ComboBox()
        Me.pnlCylinderDetail = New System.Windows.Forms.Panel()
        CType(Me.dgdGas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlCylinderDetail.SuspendLayout()
        Me.SuspendLayout()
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
        'dtpExperation
        '
        Me.dtpExperation.AccessibleDescription = CType(resources.GetObject("dtpExperation.AccessibleDescription"), String)
        Me.dtpExperation.AccessibleName = CType(resources.GetObject("dtpExperation.AccessibleName"), String)
        Me.dtpExperation.Anchor = CType(resources.GetObject("dtpExperation.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.dtpExperation.BackgroundImage = CType(resources.GetObject("dtpExperation.BackgroundImage"), System.Drawing.Image)
        Me.dtpExperation.CalendarFont = CType(resources.GetObject("dtpExperation.CalendarFont"), System.Drawing.Font)
        Me.dtpExperation.Dock = CType(resources.GetObject("dtpExperation.Dock"), System.Windows.Forms.DockStyle)
        Me.dtpExperation.DropDownAlign = CType(resources.GetObject("dtpExperation.DropDownAlign"), System.Windows.Forms.LeftRightAlignment)
        Me.dtpExperation.Enabled = CType(resources.GetObject("dtpExperation.Enabled"), Boolean)
        Me.dtpExperation.Font = CType(resources.GetObject("dtpExperation.Font"), System.Drawing.Font)
        Me.dtpExperation.ImeMode = CType(resources.GetObject("dtpExperation.ImeMode"), System.Windows.Forms.ImeMode)
        Me.dtpExperation.Location = CType(resources.GetObject("dtpExperation.Location"), System.Drawing.Point)
        Me.dtpExperation.Name = "dtpExperation"
        Me.dtpExperation.RightToLeft = CType(resources.GetObject("dtpExperation.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.dtpExperation.Size = CType(resources.GetObject("dtpExperation.Size"), System.Drawing.Size)
        Me.dtpExperation.TabIndex = CType(resources.GetObject("dtpExperation.TabIndex"), Integer)
        Me.dtpExperation.Visible = CType(resources.GetObject("dtpExperation.Visible"), Boolean)
        '
        'txtLotNo
        '
        Me.txtLotNo.AccessibleDescription = CType(resources.GetObject("txtLotNo.AccessibleDescription"), String)
        Me.txtLotNo.AccessibleName = CType(resources.GetObject("txtLotNo.AccessibleName"), String)
        Me.txtLotNo.Anchor = CType(resources.GetObject("txtLotNo.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.txtLotNo.AutoSize = CType(resources.GetObject("txtLotNo.AutoSize"), Boolean)
        Me.txtLotNo.BackgroundImage = CType(resources.GetObject("txtLotNo.BackgroundImage"), System.Drawing.Image)
        Me.txtLotNo.Dock = CType(resources.GetObject("txtLotNo.Dock"), System.Windows.Forms.DockStyle)
        Me.txtLotNo.Enabled = CType(resources.GetObject("txtLotNo.Enabled"), Boolean)
        Me.txtLotNo.Font = CType(resources.GetObject("txtLotNo.Font"), System.Drawing.Font)
        Me.txtLotNo.ImeMode = CType(resources.GetObject("txtLotNo.ImeMode"), System.Windows.Forms.ImeMode)
        Me.txtLotNo.Location = CType(resources.GetObject("txtLotNo.Location"), System.Drawing.Point)
        Me.txtLotNo.MaxLength = CType(resources.GetObject("txtLotNo.MaxLength"), Integer)
        Me.txtLotNo.Multiline = CType(resources.GetObject("txtLotNo.Multiline"), Boolean)
        Me.txtLotNo.Name = "txtLotNo"
        Me.txtLotNo.PasswordChar = CType(resources.GetObject("txtLotNo.PasswordChar"), Char)
        Me.txtLotNo.RightToLeft = CType(resources.GetObject("txtLotNo.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.txtLotNo.ScrollBars = CType(resources.GetObject("txtLotNo.ScrollBars"), System.Windows.Forms.ScrollBars)
        Me.txtLotNo.Size = CType(resources.GetObject("txtLotNo.Size"), System.Drawing.Size)
        Me.txtLotNo.TabIndex = CType(resources.GetObject("txtLotNo.TabIndex"), Integer)
        Me.txtLotNo.Text = resources.GetString("txtLotNo.Text")
        Me.txtLotNo.TextAlign = CType(resources.GetObject("txtLotNo.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.txtLotNo.Visible = CType(resources.GetObject("txtLotNo.Visible"), Boolean)
        Me.txtLotNo.WordWrap = CType(resources.GetObject("txtLotNo.WordWrap"), Boolean)
        '
        'Label1
        '
        Me.Label1.AccessibleDescription = CType(resources.GetObject("Label1.AccessibleDescription"), String)
        Me.Label1.AccessibleName = CType(resources.GetObject("Label1.AccessibleName"), String)
        Me.Label1.Anchor = CType(resources.GetObject("Label1.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = CType(resources.GetObject("Label1.AutoSize"), Boolean)
        Me.Label1.Dock = CType(resources.GetObject("Label1.Dock"), System.Windows.Forms.DockStyle)
        Me.Label1.Enabled = CType(resources.GetObject("Label1.Enabled"), Boolean)
        Me.Label1.Font = CType(resources.GetObject("Label1.Font"), System.Drawing.Font)
        Me.Label1.Image = CType(resources.GetObject("Label1.Image"), System.Drawing.Image)
        Me.Label1.ImageAlign = CType(resources.GetObject("Label1.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Label1.ImageIndex = CType(resources.GetObject("Label1.ImageIndex"), Integer)
        Me.Label1.ImeMode = CType(resources.GetObject("Label1.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Label1.Location = CType(resources.GetObject("Label1.Location"), System.Drawing.Point)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = CType(resources.GetObject("Label1.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Label1.Size = CType(resources.GetObject("Label1.Size"), System.Drawing.Size)
        Me.Label1.TabIndex = CType(resources.GetObject("Label1.TabIndex"), Integer)
        Me.Label1.Text = resources.GetString("Label1.Text")
        Me.Label1.TextAlign = CType(resources.GetObject("Label1.TextAlign"), System.Drawing.ContentAlignment)
        Me.Label1.Visible = CType(resources.GetObject("Label1.Visible"), Boolean)
        '
        'txtName
        '
        Me.txtName.AccessibleDescription = CType(resources.GetObject("txtName.AccessibleDescription"), String)
        Me.txtName.AccessibleName = CType(resources.GetObject("txtName.AccessibleName"), String)
        Me.txtName.Anchor = CType(resources.GetObject("txtName.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.txtName.AutoSize = CType(resources.GetObject("txtName.AutoSize"), Boolean)
        Me.txtName.BackgroundImage = CType(resources.GetObject("txtName.BackgroundImage"), System.Drawing.Image)
        Me.txtName.Dock = CType(resources.GetObject("txtName.Dock"), System.Windows.Forms.DockStyle)
        Me.txtName.Enabled = CType(resources.GetObject("txtName.Enabled"), Boolean)
        Me.txtName.Font = CType(resources.GetObject("txtName.Font"), System.Drawing.Font)
        Me.txtName.ImeMode = CType(resources.GetObject("txtName.ImeMode"), System.Windows.Forms.ImeMode)
        Me.txtName.Location = CType(resources.GetObject("txtName.Location"), System.Drawing.Point)
        Me.txtName.MaxLength = CType(resources.GetObject("txtName.MaxLength"), Integer)
        Me.txtName.Multiline = CType(resources.GetObject("txtName.Multiline"), Boolean)
        Me.txtName.Name = "txtName"
        Me.txtName.PasswordChar = CType(resources.GetObject("txtName.PasswordChar"), Char)
        Me.txtName.RightToLeft = CType(resources.GetObject("txtName.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.txtName.ScrollBars = CType(resources.GetObject("txtName.ScrollBars"), System.Windows.Forms.ScrollBars)
        Me.txtName.Size = CType(resources.GetObject("txtName.Size"), System.Drawing.Size)
        Me.txtName.TabIndex = CType(resources.GetObject("txtName.TabIndex"), Integer)
        Me.txtName.Text = resources.GetString("txtName.Text")
        Me.txtName.TextAlign = CType(resources.GetObject("txtName.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.txtName.Visible = CType(resources.GetObject("txtName.Visible"), Boolean)
        Me.txtName.WordWrap = CType(resources.GetObject("txtName.WordWrap"), Boolean)
        '
        'Label2
        '
        Me.Label2.AccessibleDescription = CType(resources.GetObject("Label2.AccessibleDescription"), String)
        Me.Label2.AccessibleName = CType(resources.GetObject("Label2.AccessibleName"), String)
        Me.Label2.Anchor = CType(resources.GetObject("Label2.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = CType(resources.GetObject("Label2.AutoSize"), Boolean)
        Me.Label2.Dock = CType(resources.GetObject("Label2.Dock"), System.Windows.Forms.DockStyle)
        Me.Label2.Enabled = CType(resources.GetObject("Label2.Enabled"), Boolean)
        Me.Label2.Font = CType(resources.GetObject("Label2.Font"), System.Drawing.Font)
        Me.Label2.Image = CType(resources.GetObject("Label2.Image"), System.Drawing.Image)
        Me.Label2.ImageAlign = CType(resources.GetObject("Label2.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Label2.ImageIndex = CType(resources.GetObject("Label2.ImageIndex"), Integer)
        Me.Label2.ImeMode = CType(resources.GetObject("Label2.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Label2.Location = CType(resources.GetObject("Label2.Location"), System.Drawing.Point)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = CType(resources.GetObject("Label2.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Label2.Size = CType(resources.GetObject("Label2.Size"), System.Drawing.Size)
        Me.Label2.TabIndex = CType(resources.GetObject("Label2.TabIndex"), Integer)
        Me.Label2.Text = resources.GetString("Label2.Text")
        Me.Label2.TextAlign = CType(resources.GetObject("Label2.TextAlign"), System.Drawing.ContentAlignment)
        Me.Label2.Visible = CType(resources.GetObject("Label2.Visible"), Boolean)
        '
        'Label3
        '
        Me.Label3.AccessibleDescription = CType(resources.GetObject("Label3.AccessibleDescription"), String)
        Me.Label3.AccessibleName = CType(resources.GetObject("Label3.AccessibleName"), String)
        Me.Label3.Anchor = CType(resources.GetObject("Label3.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = CType(resources.GetObject("Label3.AutoSize"), Boolean)
        Me.Label3.Dock = CType(resources.GetObject("Label3.Dock"), System.Windows.Forms.DockStyle)
        Me.Label3.Enabled = CType(resources.GetObject("Label3.Enabled"), Boolean)
        Me.Label3.Font = CType(resources.GetObject("Label3.Font"), System.Drawing.Font)
        Me.Label3.Image = CType(resources.GetObject("Label3.Image"), System.Drawing.Image)
        Me.Label3.ImageAlign = CType(resources.GetObject("Label3.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Label3.ImageIndex = CType(resources.GetObject("Label3.ImageIndex"), Integer)
        Me.Label3.ImeMode = CType(resources.GetObject("Label3.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Label3.Location = CType(resources.GetObject("Label3.Location"), System.Drawing.Point)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = CType(resources.GetObject("Label3.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Label3.Size = CType(resources.GetObject("Label3.Size"), System.Drawing.Size)
        Me.Label3.TabIndex = CType(resources.GetObject("Label3.TabIndex"), Integer)
        Me.Label3.Text = resources.GetString("Label3.Text")
        Me.Label3.TextAlign = CType(resources.GetObject("Label3.TextAlign"), System.Drawing.ContentAlignment)
        Me.Label3.Visible = CType(resources.GetObject("Label3.Visible"), Boolean)
        '
        'chkBump
        '
        Me.chkBump.AccessibleDescription = CType(resources.GetObject("chkBump.AccessibleDescription"), String)
        Me.chkBump.AccessibleName = CType(resources.GetObject("chkBump.AccessibleName"), String)
        Me.chkBump.Anchor = CType(resources.GetObject("chkBump.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.chkBump.Appearance = CType(resources.GetObject("chkBump.Appearance"), System.Windows.Forms.Appearance)
        Me.chkBump.BackgroundImage = CType(resources.GetObject("chkBump.BackgroundImage"), System.Drawing.Image)
        Me.chkBump.CheckAlign = CType(resources.GetObject("chkBump.CheckAlign"), System.Drawing.ContentAlignment)
        Me.chkBump.Dock = CType(resources.GetObject("chkBump.Dock"), System.Windows.Forms.DockStyle)
        Me.chkBump.Enabled = CType(resources.GetObject("chkBump.Enabled"), Boolean)
        Me.chkBump.FlatStyle = CType(resources.GetObject("chkBump.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.chkBump.Font = CType(resources.GetObject("chkBump.Font"), System.Drawing.Font)
        Me.chkBump.Image = CType(resources.GetObject("chkBump.Image"), System.Drawing.Image)
        Me.chkBump.ImageAlign = CType(resources.GetObject("chkBump.ImageAlign"), System.Drawing.ContentAlignment)
        Me.chkBump.ImageIndex = CType(resources.GetObject("chkBump.ImageIndex"), Integer)
        Me.chkBump.ImeMode = CType(resources.GetObject("chkBump.ImeMode"), System.Windows.Forms.ImeMode)
        Me.chkBump.Location = CType(resources.GetObject("chkBump.Location"), System.Drawing.Point)
        Me.chkBump.Name = "chkBump"
        Me.chkBump.RightToLeft = CType(resources.GetObject("chkBump.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.chkBump.Size = CType(resources.GetObject("chkBump.Size"), System.Drawing.Size)
        Me.chkBump.TabIndex = CType(resources.GetObject("chkBump.TabIndex"), Integer)
        Me.chkBump.Text = resources.GetString("chkBump.Text")
        Me.chkBump.TextAlign = CType(resources.GetObject("chkBump.TextAlign"), System.Drawing.ContentAlignment)
        Me.chkBump.Visible = CType(resources.GetObject("chkBump.Visible"), Boolean)
        '
        'dgdGas
        '
        Me.dgdGas.AccessibleDescription = CType(resources.GetObject("dgdGas.AccessibleDescription"), String)
        Me.dgdGas.AccessibleName = CType(resources.GetObject("dgdGas.AccessibleName"), String)
        Me.dgdGas.Anchor = CType(resources.GetObject("dgdGas.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.dgdGas.BackgroundImage = CType(resources.GetObject("dgdGas.BackgroundImage"), System.Drawing.Image)
        Me.dgdGas.CaptionFont = CType(resources.GetObject("dgdGas.CaptionFont"), System.Drawing.Font)
        Me.dgdGas.CaptionText = resources.GetString("dgdGas.CaptionText")
        Me.dgdGas.CaptionVisible = False
        Me.dgdGas.DataMember = ""
        Me.dgdGas.Dock = CType(resources.GetObject("dgdGas.Dock"), System.Windows.Forms.DockStyle)
        Me.dgdGas.Enabled = CType(resources.GetObject("dgdGas.Enabled"), Boolean)
        Me.dgdGas.Font = CType(resources.GetObject("dgdGas.Font"), System.Drawing.Font)
        Me.dgdGas.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.dgdGas.ImeMode = CType(resources.GetObject("dgdGas.ImeMode"), System.Windows.Forms.ImeMode)
        Me.dgdGas.Location = CType(resources.GetObject("dgdGas.Location"), System.Drawing.Point)
        Me.dgdGas.Name = "dgdGas"
        Me.dgdGas.RightToLeft = CType(resources.GetObject("dgdGas.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.dgdGas.Size = CType(resources.GetObject("dgdGas.Size"), System.Drawing.Size)
        Me.dgdGas.TabIndex = CType(resources.GetObject("dgdGas.TabIndex"), Integer)
        Me.dgdGas.Visible = CType(resources.GetObject("dgdGas.Visible"), Boolean)
        '
        'chkCalibration
        '
        Me.chkCalibration.AccessibleDescription = CType(resources.GetObject("chkCalibration.AccessibleDescription"), String)
        Me.chkCalibration.AccessibleName = CType(resources.GetObject("chkCalibration.AccessibleName"), String)
        Me.chkCalibration.Anchor = CType(resources.GetObject("chkCalibration.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.chkCalibration.Appearance = CType(resources.GetObject("chkCalibration.Appearance"), System.Windows.Forms.Appearance)
        Me.chkCalibration.BackgroundImage = CType(resources.GetObject("chkCalibration.BackgroundImage"), System.Drawing.Image)
        Me.chkCalibration.CheckAlign = CType(resources.GetObject("chkCalibration.CheckAlign"), System.Drawing.ContentAlignment)
        Me.chkCalibration.Dock = CType(resources.GetObject("chkCalibration.Dock"), System.Windows.Forms.DockStyle)
        Me.chkCalibration.Enabled = CType(resources.GetObject("chkCalibration.Enabled"), Boolean)
        Me.chkCalibration.FlatStyle = CType(resources.GetObject("chkCalibration.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.chkCalibration.Font = CType(resources.GetObject("chkCalibration.Font"), System.Drawing.Font)
        Me.chkCalibration.Image = CType(resources.GetObject("chkCalibration.Image"), System.Drawing.Image)
        Me.chkCalibration.ImageAlign = CType(resources.GetObject("chkCalibration.ImageAlign"), System.Drawing.ContentAlignment)
        Me.chkCalibration.ImageIndex = CType(resources.GetObject("chkCalibration.ImageIndex"), Integer)
        Me.chkCalibration.ImeMode = CType(resources.GetObject("chkCalibration.ImeMode"), System.Windows.Forms.ImeMode)
        Me.chkCalibration.Location = CType(resources.GetObject("chkCalibration.Location"), System.Drawing.Point)
        Me.chkCalibration.Name = "chkCalibration"
        Me.chkCalibration.RightToLeft = CType(resources.GetObject("chkCalibration.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.chkCalibration.Size = CType(resources.GetObject("chkCalibration.Size"), System.Drawing.Size)
        Me.chkCalibration.TabIndex = CType(resources.GetObject("chkCalibration.TabIndex"), Integer)
        Me.chkCalibration.Text = resources.GetString("chkCalibration.Text")
        Me.chkCalibration.TextAlign = CType(resources.GetObject("chkCalibration.TextAlign"), System.Drawing.ContentAlignment)
        Me.chkCalibration.Visible = CType(resources.GetObject("chkCalibration.Visible"), Boolean)
        '
        'cmbPreDefineCylinder
        '
        Me.cmbPreDefineCylinder.AccessibleDescription = CType(resources.GetObject("cmbPreDefineCylinder.AccessibleDescription"), String)
        Me.cmbPreDefineCylinder.AccessibleName = CType(resources.GetObject("cmbPreDefineCylinder.AccessibleName"), String)
        Me.cmbPreDefineCylinder.Anchor = CType(resources.GetObject("cmbPreDefineCylinder.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.cmbPreDefineCylinder.BackgroundImage = CType(resources.GetObject("cmbPreDefineCylinder.BackgroundImage"), System.Drawing.Image)
        Me.cmbPreDefineCylinder.Dock = CType(resources.GetObject("cmbPreDefineCylinder.Dock"), System.Windows.Forms.DockStyle)
        Me.cmbPreDefineCylinder.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPreDefineCylinder.Enabled = CType(resources.GetObject("cmbPreDefineCylinder.Enabled"), Boolean)
        Me.cmbPreDefineCylinder.Font = CType(resources.GetObject("cmbPreDefineCylinder.Font"), System.Drawing.Font)
        Me.cmbPreDefineCylinder.ImeMode = CType(resources.GetObject("cmbPreDefineCylinder.ImeMode"), System.Windows.Forms.ImeMode)
        Me.cmbPreDefineCylinder.IntegralHeight = CType(resources.GetObject("cmbPreDefineCylinder.IntegralHeight"), Boolean)
        Me.cmbPreDefineCylinder.ItemHeight = CType(resources.GetObject("cmbPreDefineCylinder.ItemHeight"), Integer)
        Me.cmbPreDefineCylinder.Location = CType(resources.GetObject("cmbPreDefineCylinder.Location"), System.Drawing.Point)
        Me.cmbPreDefineCylinder.MaxDropDownItems = CType(resources.GetObject("cmbPreDefineCylinder.MaxDropDownItems"), Integer)
        Me.cmbPreDefineCylinder.MaxLength = CType(resources.GetObject("cmbPreDefineCylinder.MaxLength"), Integer)
        Me.cmbPreDefineCylinder.Name = "cmbPreDefineCylinder"
        Me.cmbPreDefineCylinder.RightToLeft = CType(resources.GetObject("cmbPreDefineCylinder.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.cmbPreDefineCylinder.Size = CType(resources.GetObject("cmbPreDefineCylinder.Size"), System.Drawing.Size)
        Me.cmbPreDefineCylinder.TabIndex = CType(resources.GetObject("cmbPreDefineCylinder.TabIndex"), Integer)
        Me.cmbPreDefineCylinder.Text = resources.GetString("cmbPreDefineCylinder.Text")
        Me.cmbPreDefineCylinder.Visible = CType(resources.GetObject("cmbPreDefineCylinder.Visible"), Boolean)
        '
        'Label6
        '
        Me.Label6.AccessibleDescription = CType(resources.GetObject("Label6.AccessibleDescription"), String)
        Me.Label6.AccessibleName = CType(resources.GetObject("Label6.AccessibleName"), String)
        Me.Label6.Anchor = CType(resources.GetObject("Label6.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label6.AutoSize = CType(resources.GetObject("Label6.AutoSize"), Boolean)
        Me.Label6.Dock = CType(resources.GetObject("Label6.Dock"), System.Windows.Forms.DockStyle)
        Me.Label6.Enabled = CType(resources.GetObject("Label6.Enabled"), Boolean)
        Me.Label6.Font = CType(resources.GetObject("Label6.Font"), System.Drawing.Font)
        Me.Label6.Image = CType(resources.GetObject("Label6.Image"), System.Drawing.Image)
        Me.Label6.ImageAlign = CType(resources.GetObject("Label6.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Label6.ImageIndex = CType(resources.GetObject("Label6.ImageIndex"), Integer)
        Me.Label6.ImeMode = CType(resources.GetObject("Label6.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Label6.Location = CType(resources.GetObject("Label6.Location"), System.Drawing.Point)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = CType(resources.GetObject("Label6.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Label6.Size = CType(resources.GetObject("Label6.Size"), System.Drawing.Size)
        Me.Label6.TabIndex = CType(resources.GetObject("Label6.TabIndex"), Integer)
        Me.Label6.Text = resources.GetString("Label6.Text")
        Me.Label6.TextAlign = CType(resources.GetObject("Label6.TextAlign"), System.Drawing.ContentAlignment)
        Me.Label6.Visible = CType(resources.GetObject("Label6.Visible"), Boolean)
        '
        'cmbGas
        '
        Me.cmbGas.AccessibleDescription = CType(resources.GetObject("cmbGas.AccessibleDescription"), String)
        Me.cmbGas.AccessibleName = CType(resources.GetObject("cmbGas.AccessibleName"), String)
        Me.cmbGas.Anchor = CType(resources.GetObject("cmbGas.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.cmbGas.BackgroundImage = CType(resources.GetObject("cmbGas.BackgroundImage"), System.Drawing.Image)
        Me.cmbGas.Dock = CType(resources.GetObject("cmbGas.Dock"), System.Windows.Forms.DockStyle)
        Me.cmbGas.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbGas.Enabled = CType(resources.GetObject("cmbGas.Enabled"), Boolean)
        Me.cmbGas.Font = CType(resources.GetObject("cmbGas.Font"), System.Drawing.Font)
        Me.cmbGas.ImeMode = CType(resources.GetObject("cmbGas.ImeMode"), System.Windows.Forms.ImeMode)
        Me.cmbGas.IntegralHeight = CType(resources.GetObject("cmbGas.IntegralHeight"), Boolean)
        Me.cmbGas.ItemHeight = CType(resources.GetObject("cmbGas.ItemHeight"), Integer)
        Me.cmbGas.Location = CType(resources.GetObject("cmbGas.Location"), System.Drawing.Point)
        Me.cmbGas.MaxDropDownItems = CType(resources.GetObject("cmbGas.MaxDropDownItems"), Integer)
        Me.cmbGas.MaxLength = CType(resources.GetObject("cmbGas.MaxLength"), Integer)
        Me.cmbGas.Name = "cmbGas"
        Me.cmbGas.RightToLeft = CType(resources.GetObject("cmbGas.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.cmbGas.Size = CType(resources.GetObject("cmbGas.Size"), System.Drawing.Size)
        Me.cmbGas.TabIndex = CType(resources.GetObject("cmbGas.TabIndex"), Integer)
        Me.cmbGas.Text = resources.GetString("cmbGas.Text")
        Me.cmbGas.Visible = CType(resources.GetObject("cmbGas.Visible"), Boolean)
        '
        'pnlCylinderDetail
        '
        Me.pnlCylinderDetail.AccessibleDescription = CType(resources.GetObject("pnlCylinderDetail.AccessibleDescription"), String)
        Me.pnlCylinderDetail.AccessibleName = CType(resources.GetObject("pnlCylinderDetail.AccessibleName"), String)
        Me.pnlCylinderDetail.Anchor = CType(resources.GetObject("pnlCylinderDetail.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.pnlCylinderDetail.AutoScroll = CType(resources.GetObject("pnlCylinderDetail.AutoScroll"), Boolean)
        Me.pnlCylinderDetail.AutoScrollMargin = CType(resources.GetObject("pnlCylinderDetail.AutoScrollMargin"), System.Drawing.Size)
        Me.pnlCylinderDetail.AutoScrollMinSize = CType(resources.GetObject("pnlCylinderDetail.AutoScrollMinSize"), System.Drawing.Size)
        Me.pnlCylinderDetail.BackgroundImage = CType(resources.GetObject("pnlCylinderDetail.BackgroundImage"), System.Drawing.Image)
        Me.pnlCylinderDetail.Controls.AddRange(New System.Windows.Forms.Control() {Me.cmbGas, Me.dgdGas, Me.Label1, Me.chkBump, Me.dtpExperation, Me.chkCalibration, Me.txtName, Me.Label2, Me.Label6, Me.txtLotNo, Me.Label3, Me.cmbPreDefineCylinder})
        Me.pnlCylinderDetail.Dock = CType(resources.GetObject("pnlCylinderDetail.Dock"), System.Windows.Forms.DockStyle)
        Me.pnlCylinderDetail.Enabled = CType(resources.GetObject("pnlCylinderDetail.Enabled"), Boolean)
        Me.pnlCylinderDetail.Font = CType(resources.GetObject("pnlCylinderDetail.Font"), System.Drawing.Font)
        Me.pnlCylinderDetail.ImeMode = CType(resources.GetObject("pnlCylinderDetail.ImeMode"), System.Windows.Forms.ImeMode)
        Me.pnlCylinderDetail.Location = CType(resources.GetObject("pnlCylinderDetail.Location"), System.Drawing.Point)
        Me.pnlCylinderDetail.Name = "pnlCylinderDetail"
        Me.pnlCylinderDetail.RightToLeft = CType(resources.GetObject("pnlCylinderDetail.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.pnlCylinderDetail.Size = CType(resources.GetObject("pnlCylinderDetail.Size"), System.Drawing.Size)
        Me.pnlCylinderDetail.TabIndex = CType(resources.GetObject("pnlCylinderDetail.TabIndex"), Integer)
        Me.pnlCylinderDetail.Text = resources.GetString("pnlCylinderDetail.Text")
        Me.pnlCylinderDetail.Visible = CType(resources.GetObject("pnlCylinderDetail.Visible"), Boolean)
        '
        'frmCylinderDetail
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
        Me.ControlBox = False
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.pnlCylinderDetail, Me.btnOK, Me.btnCancel})
        Me.Dock = CType(resources.GetObject("$this.Dock"), System.Windows.Forms.DockStyle)
        Me.Enabled = CType(resources.GetObject("$this.Enabled"), Boolean)
        Me.Font = CType(resources.GetObject("$this.Font"), System.Drawing.Font)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.ImeMode = CType(resources.GetObject("$this.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Location = CType(resources.GetObject("$this.Location"), System.Drawing.Point)
        Me.MaximumSize = CType(resources.GetObject("$this.MaximumSize"), System.Drawing.Size)
        Me.MinimumSize = CType(resources.GetObject("$this.MinimumSize"), System.Drawing.Size)
        Me.Name = "frmCylinderDetail"
        Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = CType(resources.GetObject("$this.StartPosition"), System.Windows.Forms.FormStartPosition)
        Me.Text = resources.GetString("$this.Text")
        Me.Visible = CType(resources.GetObject("$this.Visible"), Boolean)
        CType(Me.dgdGas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlCylinderDetail.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
