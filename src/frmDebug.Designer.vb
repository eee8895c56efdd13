Imports System.ComponentModel

Partial Class frmDebug
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents nudInterval As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblSts As System.Windows.Forms.Label
    Friend WithEvents chkAlternately As System.Windows.Forms.CheckBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmDebug))
        Me.nudInterval = New System.Windows.Forms.NumericUpDown
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnStart = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblSts = New System.Windows.Forms.Label
        Me.chkAlternately = New System.Windows.Forms.CheckBox
        CType(Me.nudInterval, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'nudInterval
        '
        Me.nudInterval.AccessibleDescription = CType(resources.GetObject("nudInterval.AccessibleDescription"), String)
        Me.nudInterval.AccessibleName = CType(resources.GetObject("nudInterval.AccessibleName"), String)
        Me.nudInterval.Anchor = CType(resources.GetObject("nudInterval.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.nudInterval.Dock = CType(resources.GetObject("nudInterval.Dock"), System.Windows.Forms.DockStyle)
        Me.nudInterval.Enabled = CType(resources.GetObject("nudInterval.Enabled"), Boolean)
        Me.nudInterval.Font = CType(resources.GetObject("nudInterval.Font"), System.Drawing.Font)
        Me.nudInterval.ImeMode = CType(resources.GetObject("nudInterval.ImeMode"), System.Windows.Forms.ImeMode)
        Me.nudInterval.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudInterval.Location = CType(resources.GetObject("nudInterval.Location"), System.Drawing.Point)
        Me.nudInterval.Maximum = New Decimal(New Integer() {3600, 0, 0, 0})
        Me.nudInterval.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudInterval.Name = "nudInterval"
        Me.nudInterval.RightToLeft = CType(resources.GetObject("nudInterval.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.nudInterval.Size = CType(resources.GetObject("nudInterval.Size"), System.Drawing.Size)
        Me.nudInterval.TabIndex = CType(resources.GetObject("nudInterval.TabIndex"), Integer)
        Me.nudInterval.TextAlign = CType(resources.GetObject("nudInterval.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.nudInterval.ThousandsSeparator = CType(resources.GetObject("nudInterval.ThousandsSeparator"), Boolean)
        Me.nudInterval.UpDownAlign = CType(resources.GetObject("nudInterval.UpDownAlign"), System.Windows.Forms.LeftRightAlignment)
        Me.nudInterval.Value = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudInterval.Visible = CType(resources.GetObject("nudInterval.Visible"), Boolean)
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
        'btnStart
        '
        Me.btnStart.AccessibleDescription = CType(resources.GetObject("btnStart.AccessibleDescription"), String)
        Me.btnStart.AccessibleName = CType(resources.GetObject("btnStart.AccessibleName"), String)
        Me.btnStart.Anchor = CType(resources.GetObject("btnStart.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.btnStart.BackgroundImage = CType(resources.GetObject("btnStart.BackgroundImage"), System.Drawing.Image)
        Me.btnStart.Dock = CType(resources.GetObject("btnStart.Dock"), System.Windows.Forms.DockStyle)
        Me.btnStart.Enabled = CType(resources.GetObject("btnStart.Enabled"), Boolean)
        Me.btnStart.FlatStyle = CType(resources.GetObject("btnStart.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.btnStart.Font = CType(resources.GetObject("btnStart.Font"), System.Drawing.Font)
        Me.btnStart.Image = CType(resources.GetObject("btnStart.Image"), System.Drawing.Image)
        Me.btnStart.ImageAlign = CType(resources.GetObject("btnStart.ImageAlign"), System.Drawing.ContentAlignment)
        Me.btnStart.ImageIndex = CType(resources.GetObject("btnStart.ImageIndex"), Integer)
        Me.btnStart.ImeMode = CType(resources.GetObject("btnStart.ImeMode"), System.Windows.Forms.ImeMode)
        Me.btnStart.Location = CType(resources.GetObject("btnStart.Location"), System.Drawing.Point)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.RightToLeft = CType(resources.GetObject("btnStart.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.btnStart.Size = CType(resources.GetObject("btnStart.Size"), System.Drawing.Size)
        Me.btnStart.TabIndex = CType(resources.GetObject("btnStart.TabIndex"), Integer)
        Me.btnStart.Text = resources.GetString("btnStart.Text")
        Me.btnStart.TextAlign = CType(resources.GetObject("btnStart.TextAlign"), System.Drawing.ContentAlignment)
        Me.btnStart.Visible = CType(resources.GetObject("btnStart.Visible"), Boolean)
        '
        'btnCancel
        '
        Me.btnCancel.AccessibleDescription = CType(resources.GetObject("btnCancel.AccessibleDescription"), String)
        Me.btnCancel.AccessibleName = CType(resources.GetObject("btnCancel.AccessibleName"), String)
        Me.btnCancel.Anchor = CType(resources.GetObject("btnCancel.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackgroundImage = CType(resources.GetObject("btnCancel.BackgroundImage"), System.Drawing.Image)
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
        'lblSts
        '
        Me.lblSts.AccessibleDescription = CType(resources.GetObject("lblSts.AccessibleDescription"), String)
        Me.lblSts.AccessibleName = CType(resources.GetObject("lblSts.AccessibleName"), String)
        Me.lblSts.Anchor = CType(resources.GetObject("lblSts.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblSts.AutoSize = CType(resources.GetObject("lblSts.AutoSize"), Boolean)
        Me.lblSts.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSts.Dock = CType(resources.GetObject("lblSts.Dock"), System.Windows.Forms.DockStyle)
        Me.lblSts.Enabled = CType(resources.GetObject("lblSts.Enabled"), Boolean)
        Me.lblSts.Font = CType(resources.GetObject("lblSts.Font"), System.Drawing.Font)
        Me.lblSts.Image = CType(resources.GetObject("lblSts.Image"), System.Drawing.Image)
        Me.lblSts.ImageAlign = CType(resources.GetObject("lblSts.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblSts.ImageIndex = CType(resources.GetObject("lblSts.ImageIndex"), Integer)
        Me.lblSts.ImeMode = CType(resources.GetObject("lblSts.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblSts.Location = CType(resources.GetObject("lblSts.Location"), System.Drawing.Point)
        Me.lblSts.Name = "lblSts"
        Me.lblSts.RightToLeft = CType(resources.GetObject("lblSts.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblSts.Size = CType(resources.GetObject("lblSts.Size"), System.Drawing.Size)
        Me.lblSts.TabIndex = CType(resources.GetObject("lblSts.TabIndex"), Integer)
        Me.lblSts.Text = resources.GetString("lblSts.Text")
        Me.lblSts.TextAlign = CType(resources.GetObject("lblSts.TextAlign"), System.Drawing.ContentAlignment)
        Me.lblSts.Visible = CType(resources.GetObject("lblSts.Visible"), Boolean)
        '
        'chkAlternately
        '
        Me.chkAlternately.AccessibleDescription = CType(resources.GetObject("chkAlternately.AccessibleDescription"), String)
        Me.chkAlternately.AccessibleName = CType(resources.GetObject("chkAlternately.AccessibleName"), String)
        Me.chkAlternately.Anchor = CType(resources.GetObject("chkAlternately.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.chkAlternately.Appearance = CType(resources.GetObject("chkAlternately.Appearance"), System.Windows.Forms.Appearance)
        Me.chkAlternately.BackgroundImage = CType(resources.GetObject("chkAlternately.BackgroundImage"), System.Drawing.Image)
        Me.chkAlternately.CheckAlign = CType(resources.GetObject("chkAlternately.CheckAlign"), System.Drawing.ContentAlignment)
        Me.chkAlternately.Dock = CType(resources.GetObject("chkAlternately.Dock"), System.Windows.Forms.DockStyle)
        Me.chkAlternately.Enabled = CType(resources.GetObject("chkAlternately.Enabled"), Boolean)
        Me.chkAlternately.FlatStyle = CType(resources.GetObject("chkAlternately.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.chkAlternately.Font = CType(resources.GetObject("chkAlternately.Font"), System.Drawing.Font)
        Me.chkAlternately.Image = CType(resources.GetObject("chkAlternately.Image"), System.Drawing.Image)
        Me.chkAlternately.ImageAlign = CType(resources.GetObject("chkAlternately.ImageAlign"), System.Drawing.ContentAlignment)
        Me.chkAlternately.ImageIndex = CType(resources.GetObject("chkAlternately.ImageIndex"), Integer)
        Me.chkAlternately.ImeMode = CType(resources.GetObject("chkAlternately.ImeMode"), System.Windows.Forms.ImeMode)
        Me.chkAlternately.Location = CType(resources.GetObject("chkAlternately.Location"), System.Drawing.Point)
        Me.chkAlternately.Name = "chkAlternately"
        Me.chkAlternately.RightToLeft = CType(resources.GetObject("chkAlternately.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.chkAlternately.Size = CType(resources.GetObject("chkAlternately.Size"), System.Drawing.Size)
        Me.chkAlternately.TabIndex = CType(resources.GetObject("chkAlternately.TabIndex"), Integer)
        Me.chkAlternately.Text = resources.GetString("chkAlternately.Text")
        Me.chkAlternately.TextAlign = CType(resources.GetObject("chkAlternately.TextAlign"), System.Drawing.ContentAlignment)
        Me.chkAlternately.Visible = CType(resources.GetObject("chkAlternately.Visible"), Boolean)
        '
        'frmDebug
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
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkAlternately, Me.lblSts, Me.btnCancel, Me.btnStart, Me.Label1, Me.nudInterval, Me.Label2})
        Me.Dock = CType(resources.GetObject("$this.Dock"), System.Windows.Forms.DockStyle)
        Me.Enabled = CType(resources.GetObject("$this.Enabled"), Boolean)
        Me.Font = CType(resources.GetObject("$this.Font"), System.Drawing.Font)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.ImeMode = CType(resources.GetObject("$this.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Location = CType(resources.GetObject("$this.Location"), System.Drawing.Point)
        Me.MaximumSize = CType(resources.GetObject("$this.MaximumSize"), System.Drawing.Size)
        Me.MinimumSize = CType(resources.GetObject("$this.MinimumSize"), System.Drawing.Size)
        Me.Name = "frmDebug"
        Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.StartPosition = CType(resources.GetObject("$this.StartPosition"), System.Windows.Forms.FormStartPosition)
        Me.Text = resources.GetString("$this.Text")
        Me.Visible = CType(resources.GetObject("$this.Visible"), Boolean)
        CType(Me.nudInterval, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
