Partial Class LogHeader
    Inherits System.Windows.Forms.UserControl

    'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents pnlHistoryDetailTrend As System.Windows.Forms.Panel
    Friend WithEvents txtSampleInterval As System.Windows.Forms.TextBox
    Friend WithEvents txtSampleCount As System.Windows.Forms.TextBox
    Friend WithEvents txtStationID As System.Windows.Forms.TextBox
    Friend WithEvents txtSerialNo As System.Windows.Forms.TextBox
    Friend WithEvents txtDateTime As System.Windows.Forms.TextBox
    Friend WithEvents txtUserID As System.Windows.Forms.TextBox
    Friend WithEvents lvwSensor As System.Windows.Forms.ListView
    Friend WithEvents lblSampleInterval As System.Windows.Forms.Label
    Friend WithEvents lblSampleCount As System.Windows.Forms.Label
    Friend WithEvents lblUserID As System.Windows.Forms.Label
    Friend WithEvents lblStationID As System.Windows.Forms.Label
    Friend WithEvents lblSerialNo As System.Windows.Forms.Label
    Friend WithEvents lblDateTime As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents pnlOperator As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtOperator As System.Windows.Forms.TextBox
    Friend WithEvents pnlPrint As System.Windows.Forms.Panel
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents txtMemo As System.Windows.Forms.TextBox

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(LogHeader))
        Me.pnlHistoryDetailTrend = New System.Windows.Forms.Panel()
        Me.lblSampleCount = New System.Windows.Forms.Label()
        Me.txtSampleInterval = New System.Windows.Forms.TextBox()
        Me.txtSampleCount = New System.Windows.Forms.TextBox()
        Me.lblSampleInterval = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.lvwSensor = New System.Windows.Forms.ListView()
        Me.lblUserID = New System.Windows.Forms.Label()
        Me.txtUserID = New System.Windows.Forms.TextBox()
        Me.txtStationID = New System.Windows.Forms.TextBox()
        Me.txtSerialNo = New System.Windows.Forms.TextBox()
        Me.lblStationID = New System.Windows.Forms.Label()
        Me.lblSerialNo = New System.Windows.Forms.Label()
        Me.lblDateTime = New System.Windows.Forms.Label()
        Me.txtDateTime = New System.Windows.Forms.TextBox()
        Me.pnlOperator = New System.Windows.Forms.Panel()
        Me.txtOperator = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.pnlPrint = New System.Windows.Forms.Panel()
        Me.btnPrint = New System.Windows.Forms.Button()
        Me.txtMemo = New System.Windows.Forms.TextBox()
        Me.pnlHistoryDetailTrend.SuspendLayout()
        Me.pnlOperator.SuspendLayout()
        Me.pnlPrint.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlHistoryDetailTrend
        '
        Me.pnlHistoryDetailTrend.AccessibleDescription = CType(resources.GetObject("pnlHistoryDetailTrend.AccessibleDescription"), String)
        Me.pnlHistoryDetailTrend.AccessibleName = CType(resources.GetObject("pnlHistoryDetailTrend.AccessibleName"), String)
        Me.pnlHistoryDetailTrend.Anchor = CType(resources.GetObject("pnlHistoryDetailTrend.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.pnlHistoryDetailTrend.AutoScroll = CType(resources.GetObject("pnlHistoryDetailTrend.AutoScroll"), Boolean)
        Me.pnlHistoryDetailTrend.AutoScrollMargin = CType(resources.GetObject("pnlHistoryDetailTrend.AutoScrollMargin"), System.Drawing.Size)
        Me.pnlHistoryDetailTrend.AutoScrollMinSize = CType(resources.GetObject("pnlHistoryDetailTrend.AutoScrollMinSize"), System.Drawing.Size)
        Me.pnlHistoryDetailTrend.BackgroundImage = CType(resources.GetObject("pnlHistoryDetailTrend.BackgroundImage"), System.Drawing.Image)
        Me.pnlHistoryDetailTrend.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblSampleCount, Me.txtSampleInterval, Me.txtSampleCount, Me.lblSampleInterval, Me.TextBox1})
        Me.pnlHistoryDetailTrend.Dock = CType(resources.GetObject("pnlHistoryDetailTrend.Dock"), System.Windows.Forms.DockStyle)
        Me.pnlHistoryDetailTrend.Enabled = CType(resources.GetObject("pnlHistoryDetailTrend.Enabled"), Boolean)
        Me.pnlHistoryDetailTrend.Font = CType(resources.GetObject("pnlHistoryDetailTrend.Font"), System.Drawing.Font)
        Me.pnlHistoryDetailTrend.ImeMode = CType(resources.GetObject("pnlHistoryDetailTrend.ImeMode"), System.Windows.Forms.ImeMode)
        Me.pnlHistoryDetailTrend.Location = CType(resources.GetObject("pnlHistoryDetailTrend.Location"), System.Drawing.Point)
        Me.pnlHistoryDetailTrend.Name = "pnlHistoryDetailTrend"
        Me.pnlHistoryDetailTrend.RightToLeft = CType(resources.GetObject("pnlHistoryDetailTrend.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.pnlHistoryDetailTrend.Size = CType(resources.GetObject("pnlHistoryDetailTrend.Size"), System.Drawing.Size)
        Me.pnlHistoryDetailTrend.TabIndex = CType(resources.GetObject("pnlHistoryDetailTrend.TabIndex"), Integer)
        Me.pnlHistoryDetailTrend.Text = resources.GetString("pnlHistoryDetailTrend.Text")
        Me.pnlHistoryDetailTrend.Visible = CType(resources.GetObject("pnlHistoryDetailTrend.Visible"), Boolean)
        '
        'lblSampleCount
        '
        Me.lblSampleCount.AccessibleDescription = CType(resources.GetObject("lblSampleCount.AccessibleDescription"), String)
        Me.lblSampleCount.AccessibleName = CType(resources.GetObject("lblSampleCount.AccessibleName"), String)
        Me.lblSampleCount.Anchor = CType(resources.GetObject("lblSampleCount.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblSampleCount.AutoSize = CType(resources.GetObject("lblSampleCount.AutoSize"), Boolean)
        Me.lblSampleCount.Dock = CType(resources.GetObject("lblSampleCount.Dock"), System.Windows.Forms.DockStyle)
        Me.lblSampleCount.Enabled = CType(resources.GetObject("lblSampleCount.Enabled"), Boolean)
        Me.lblSampleCount.Font = CType(resources.GetObject("lblSampleCount.Font"), System.Drawing.Font)
        Me.lblSampleCount.Image = CType(resources.GetObject("lblSampleCount.Image"), System.Drawing.Image)
        Me.lblSampleCount.ImageAlign = CType(resources.GetObject("lblSampleCount.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblSampleCount.ImageIndex = CType(resources.GetObject("lblSampleCount.ImageIndex"), Integer)
        Me.lblSampleCount.ImeMode = CType(resources.GetObject("lblSampleCount.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblSampleCount.Location = CType(resources.GetObject("lblSampleCount.Location"), System.Drawing.Point)
        Me.lblSampleCount.Name = "lblSampleCount"
        Me.lblSampleCount.RightToLeft = CType(resources.GetObject("lblSampleCount.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblSampleCount.Size = CType(resources.GetObject("lblSampleCount.Size"), System.Drawing.Size)
        Me.lblSampleCount.TabIndex = CType(resources.GetObject("lblSampleCount.TabIndex"), Integer)
        Me.lblSampleCount.Text = resources.GetString("lblSampleCount.Text")
        Me.lblSampleCount.TextAlign = CType(resources.GetObject("lblSampleCount.TextAlign"), System.Drawing.ContentAlignment)
        Me.lblSampleCount.Visible = CType(resources.GetObject("lblSampleCount.Visible"), Boolean)
        '
        'txtSampleInterval
        '
        Me.txtSampleInterval.AccessibleDescription = CType(resources.GetObject("txtSampleInterval.AccessibleDescription"), String)
        Me.txtSampleInterval.AccessibleName = CType(resources.GetObject("txtSampleInterval.AccessibleName"), String)
        Me.txtSampleInterval.Anchor = CType(resources.GetObject("txtSampleInterval.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.txtSampleInterval.AutoSize = CType(resources.GetObject("txtSampleInterval.AutoSize"), Boolean)
        Me.txtSampleInterval.BackgroundImage = CType(resources.GetObject("txtSampleInterval.BackgroundImage"), System.Drawing.Image)
        Me.txtSampleInterval.Dock = CType(resources.GetObject("txtSampleInterval.Dock"), System.Windows.Forms.DockStyle)
        Me.txtSampleInterval.Enabled = CType(resources.GetObject("txtSampleInterval.Enabled"), Boolean)
        Me.txtSampleInterval.Font = CType(resources.GetObject("txtSampleInterval.Font"), System.Drawing.Font)
        Me.txtSampleInterval.ImeMode = CType(resources.GetObject("txtSampleInterval.ImeMode"), System.Windows.Forms.ImeMode)
        Me.txtSampleInterval.Location = CType(resources.GetObject("txtSampleInterval.Location"), System.Drawing.Point)
        Me.txtSampleInterval.MaxLength = CType(resources.GetObject("txtSampleInterval.MaxLength"), Integer)
        Me.txtSampleInterval.Multiline = CType(resources.GetObject("txtSampleInterval.Multiline"), Boolean)
        Me.txtSampleInterval.Name = "txtSampleInterval"
        Me.txtSampleInterval.PasswordChar = CType(resources.GetObject("txtSampleInterval.PasswordChar"), Char)
        Me.txtSampleInterval.ReadOnly = True
        Me.txtSampleInterval.RightToLeft = CType(resources.GetObject("txtSampleInterval.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.txtSampleInterval.ScrollBars = CType(resources.GetObject("txtSampleInterval.ScrollBars"), System.Windows.Forms.ScrollBars)
        Me.txtSampleInterval.Size = CType(resources.GetObject("txtSampleInterval.Size"), System.Drawing.Size)
        Me.txtSampleInterval.TabIndex = CType(resources.GetObject("txtSampleInterval.TabIndex"), Integer)
        Me.txtSampleInterval.TabStop = False
        Me.txtSampleInterval.Text = resources.GetString("txtSampleInterval.Text")
        Me.txtSampleInterval.TextAlign = CType(resources.GetObject("txtSampleInterval.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.txtSampleInterval.Visible = CType(resources.GetObject("txtSampleInterval.Visible"), Boolean)
        Me.txtSampleInterval.WordWrap = CType(resources.GetObject("txtSampleInterval.WordWrap"), Boolean)
        '
        'txtSampleCount
        '
        Me.txtSampleCount.AccessibleDescription = CType(resources.GetObject("txtSampleCount.AccessibleDescription"), String)
        Me.txtSampleCount.AccessibleName = CType(resources.GetObject("txtSampleCount.AccessibleName"), String)
        Me.txtSampleCount.Anchor = CType(resources.GetObject("txtSampleCount.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.txtSampleCount.AutoSize = CType(resources.GetObject("txtSampleCount.AutoSize"), Boolean)
        Me.txtSampleCount.BackgroundImage = CType(resources.GetObject("txtSampleCount.BackgroundImage"), System.Drawing.Image)
        Me.txtSampleCount.Dock = CType(resources.GetObject("txtSampleCount.Dock"), System.Windows.Forms.DockStyle)
        Me.txtSampleCount.Enabled = CType(resources.GetObject("txtSampleCount.Enabled"), Boolean)
        Me.txtSampleCount.Font = CType(resources.GetObject("txtSampleCount.Font"), System.Drawing.Font)
        Me.txtSampleCount.ImeMode = CType(resources.GetObject("txtSampleCount.ImeMode"), System.Windows.Forms.ImeMode)
        Me.txtSampleCount.Location = CType(resources.GetObject("txtSampleCount.Location"), System.Drawing.Point)
        Me.txtSampleCount.MaxLength = CType(resources.GetObject("txtSampleCount.MaxLength"), Integer)
        Me.txtSampleCount.Multiline = CType(resources.GetObject("txtSampleCount.Multiline"), Boolean)
        Me.txtSampleCount.Name = "txtSampleCount"
        Me.txtSampleCount.PasswordChar = CType(resources.GetObject("txtSampleCount.PasswordChar"), Char)
        Me.txtSampleCount.ReadOnly = True
        Me.txtSampleCount.RightToLeft = CType(resources.GetObject("txtSampleCount.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.txtSampleCount.ScrollBars = CType(resources.GetObject("txtSampleCount.ScrollBars"), System.Windows.Forms.ScrollBars)
        Me.txtSampleCount.Size = CType(resources.GetObject("txtSampleCount.Size"), System.Drawing.Size)
        Me.txtSampleCount.TabIndex = CType(resources.GetObject("txtSampleCount.TabIndex"), Integer)
        Me.txtSampleCount.TabStop = False
        Me.txtSampleCount.Text = resources.GetString("txtSampleCount.Text")
        Me.txtSampleCount.TextAlign = CType(resources.GetObject("txtSampleCount.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.txtSampleCount.Visible = CType(resources.GetObject("txtSampleCount.Visible"), Boolean)
        Me.txtSampleCount.WordWrap = CType(resources.GetObject("txtSampleCount.WordWrap"), Boolean)
        '
        'lblSampleInterval
        '
        Me.lblSampleInterval.AccessibleDescription = CType(resources.GetObject("lblSampleInterval.AccessibleDescription"), String)
        Me.lblSampleInterval.AccessibleName = CType(resources.GetObject("lblSampleInterval.AccessibleName"), String)
        Me.lblSampleInterval.Anchor = CType(resources.GetObject("lblSampleInterval.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblSampleInterval.AutoSize = CType(resources.GetObject("lblSampleInterval.AutoSize"), Boolean)
        Me.lblSampleInterval.Dock = CType(resources.GetObject("lblSampleInterval.Dock"), System.Windows.Forms.DockStyle)
        Me.lblSampleInterval.Enabled = CType(resources.GetObject("lblSampleInterval.Enabled"), Boolean)
        Me.lblSampleInterval.Font = CType(resources.GetObject("lblSampleInterval.Font"), System.Drawing.Font)
        Me.lblSampleInterval.Image = CType(resources.GetObject("lblSampleInterval.Image"), System.Drawing.Image)
        Me.lblSampleInterval.ImageAlign = CType(resources.GetObject("lblSampleInterval.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblSampleInterval.ImageIndex = CType(resources.GetObject("lblSampleInterval.ImageIndex"), Integer)
        Me.lblSampleInterval.ImeMode = CType(resources.GetObject("lblSampleInterval.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblSampleInterval.Location = CType(resources.GetObject("lblSampleInterval.Location"), System.Drawing.Point)
        Me.lblSampleInterval.Name = "lblSampleInterval"
        Me.lblSampleInterval.RightToLeft = CType(resources.GetObject("lblSampleInterval.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblSampleInterval.Size = CType(resources.GetObject("lblSampleInterval.Size"), System.Drawing.Size)
        Me.lblSampleInterval.TabIndex = CType(resources.GetObject("lblSampleInterval.TabIndex"), Integer)
        Me.lblSampleInterval.Text = resources.GetString("lblSampleInterval.Text")
        Me.lblSampleInterval.TextAlign = CType(resources.GetObject("lblSampleInterval.TextAlign"), System.Drawing.ContentAlignment)
        Me.lblSampleInterval.Visible = CType(resources.GetObject("lblSampleInterval.Visible"), Boolean)
        '
        'TextBox1
        '
        Me.TextBox1.AccessibleDescription = CType(resources.GetObject("TextBox1.AccessibleDescription"), String)
        Me.TextBox1.AccessibleName = CType(resources.GetObject("TextBox1.AccessibleName"), String)
        Me.TextBox1.Anchor = CType(resources.GetObject("TextBox1.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.TextBox1.AutoSize = CType(resources.GetObject("TextBox1.AutoSize"), Boolean)
        Me.TextBox1.BackgroundImage = CType(resources.GetObject("TextBox1.BackgroundImage"), System.Drawing.Image)
        Me.TextBox1.Dock = CType(resources.GetObject("TextBox1.Dock"), System.Windows.Forms.DockStyle)
        Me.TextBox1.Enabled = CType(resources.GetObject("TextBox1.Enabled"), Boolean)
        Me.TextBox1.Font = CType(resources.GetObject("TextBox1.Font"), System.Drawing.Font)
        Me.TextBox1.ImeMode = CType(resources.GetObject("TextBox1.ImeMode"), System.Windows.Forms.ImeMode)
        Me.TextBox1.Location = CType(resources.GetObject("TextBox1.Location"), System.Drawing.Point)
        Me.TextBox1.MaxLength = CType(resources.GetObject("TextBox1.MaxLength"), Integer)
        Me.TextBox1.Multiline = CType(resources.GetObject("TextBox1.Multiline"), Boolean)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.PasswordChar = CType(resources.GetObject("TextBox1.PasswordChar"), Char)
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.RightToLeft = CType(resources.GetObject("TextBox1.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.TextBox1.ScrollBars = CType(resources.GetObject("TextBox1.ScrollBars"), System.Windows.Forms.ScrollBars)
        Me.TextBox1.Size = CType(resources.GetObject("TextBox1.Size"), System.Drawing.Size)
        Me.TextBox1.TabIndex = CType(resources.GetObject("TextBox1.TabIndex"), Integer)
        Me.TextBox1.Text = resources.GetString("TextBox1.Text")
        Me.TextBox1.TextAlign = CType(resources.GetObject("TextBox1.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.TextBox1.Visible = CType(resources.GetObject("TextBox1.Visible"), Boolean)
        Me.TextBox1.WordWrap = CType(resources.GetObject("TextBox1.WordWrap"), Boolean)
        '
        'lvwSensor
        '
        Me.lvwSensor.AccessibleDescription = CType(resources.GetObject("lvwSensor.AccessibleDescription"), String)
        Me.lvwSensor.AccessibleName = CType(resources.GetObject("lvwSensor.AccessibleName"), String)
        Me.lvwSensor.Alignment = CType(resources.GetObject("lvwSensor.Alignment"), System.Windows.Forms.ListViewAlignment)
        Me.lvwSensor.Anchor = CType(resources.GetObject("lvwSensor.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lvwSensor.BackgroundImage = CType(resources.GetObject("lvwSensor.BackgroundImage"), System.Drawing.Image)
        Me.lvwSensor.Dock = CType(resources.GetObject("lvwSensor.Dock"), System.Windows.Forms.DockStyle)
        Me.lvwSensor.Enabled = CType(resources.GetObject("lvwSensor.Enabled"), Boolean)
        Me.lvwSensor.Font = CType(resources.GetObject("lvwSensor.Font"), System.Drawing.Font)
        Me.lvwSensor.GridLines = True
        Me.lvwSensor.ImeMode = CType(resources.GetObject("lvwSensor.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lvwSensor.LabelWrap = CType(resources.GetObject("lvwSensor.LabelWrap"), Boolean)
        Me.lvwSensor.Location = CType(resources.GetObject("lvwSensor.Location"), System.Drawing.Point)
        Me.lvwSensor.MultiSelect = False
        Me.lvwSensor.Name = "lvwSensor"
        Me.lvwSensor.RightToLeft = CType(resources.GetObject("lvwSensor.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lvwSensor.Size = CType(resources.GetObject("lvwSensor.Size"), System.Drawing.Size)
        Me.lvwSensor.TabIndex = CType(resources.GetObject("lvwSensor.TabIndex"), Integer)
        Me.lvwSensor.TabStop = False
        Me.lvwSensor.Text = resources.GetString("lvwSensor.Text")
        Me.lvwSensor.View = System.Windows.Forms.View.Details
        Me.lvwSensor.Visible = CType(resources.GetObject("lvwSensor.Visible"), Boolean)
        '
        'lblUserID
        '
        Me.lblUserID.AccessibleDescription = CType(resources.GetObject("lblUserID.AccessibleDescription"), String)
        Me.lblUserID.AccessibleName = CType(resources.GetObject("lblUserID.AccessibleName"), String)
        Me.lblUserID.Anchor = CType(resources.GetObject("lblUserID.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblUserID.AutoSize = CType(resources.GetObject("lblUserID.AutoSize"), Boolean)
        Me.lblUserID.Dock = CType(resources.GetObject("lblUserID.Dock"), System.Windows.Forms.DockStyle)
        Me.lblUserID.Enabled = CType(resources.GetObject("lblUserID.Enabled"), Boolean)
        Me.lblUserID.Font = CType(resources.GetObject("lblUserID.Font"), System.Drawing.Font)
        Me.lblUserID.Image = CType(resources.GetObject("lblUserID.Image"), System.Drawing.Image)
        Me.lblUserID.ImageAlign = CType(resources.GetObject("lblUserID.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblUserID.ImageIndex = CType(resources.GetObject("lblUserID.ImageIndex"), Integer)
        Me.lblUserID.ImeMode = CType(resources.GetObject("lblUserID.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblUserID.Location = CType(resources.GetObject("lblUserID.Location"), System.Drawing.Point)
        Me.lblUserID.Name = "lblUserID"
        Me.lblUserID.RightToLeft = CType(resources.GetObject("lblUserID.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblUserID.Size = CType(resources.GetObject("lblUserID.Size"), System.Drawing.Size)
        Me.lblUserID.TabIndex = CType(resources.GetObject("lblUserID.TabIndex"), Integer)
        Me.lblUserID.Text = resources.GetString("lblUserID.Text")
        Me.lblUserID.TextAlign = CType(resources.GetObject("lblUserID.TextAlign"), System.Drawing.ContentAlignment)
        Me.lblUserID.Visible = CType(resources.GetObject("lblUserID.Visible"), Boolean)
        '
        'txtUserID
        '
        Me.txtUserID.AccessibleDescription = CType(resources.GetObject("txtUserID.AccessibleDescription"), String)
        Me.txtUserID.AccessibleName = CType(resources.GetObject("txtUserID.AccessibleName"), String)
        Me.txtUserID.Anchor = CType(resources.GetObject("txtUserID.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.txtUserID.AutoSize = CType(resources.GetObject("txtUserID.AutoSize"), Boolean)
        Me.txtUserID.BackgroundImage = CType(resources.GetObject("txtUserID.BackgroundImage"), System.Drawing.Image)
        Me.txtUserID.Dock = CType(resources.GetObject("txtUserID.Dock"), System.Windows.Forms.DockStyle)
        Me.txtUserID.Enabled = CType(resources.GetObject("txtUserID.Enabled"), Boolean)
        Me.txtUserID.Font = CType(resources.GetObject("txtUserID.Font"), System.Drawing.Font)
        Me.txtUserID.ImeMode = CType(resources.GetObject("txtUserID.ImeMode"), System.Windows.Forms.ImeMode)
        Me.txtUserID.Location = CType(resources.GetObject("txtUserID.Location"), System.Drawing.Point)
        Me.txtUserID.MaxLength = CType(resources.GetObject("txtUserID.MaxLength"), Integer)
        Me.txtUserID.Multiline = CType(resources.GetObject("txtUserID.Multiline"), Boolean)
        Me.txtUserID.Name = "txtUserID"
        Me.txtUserID.PasswordChar = CType(resources.GetObject("txtUserID.PasswordChar"), Char)
        Me.txtUserID.ReadOnly = True
        Me.txtUserID.RightToLeft = CType(resources.GetObject("txtUserID.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.txtUserID.ScrollBars = CType(resources.GetObject("txtUserID.ScrollBars"), System.Windows.Forms.ScrollBars)
        Me.txtUserID.Size = CType(resources.GetObject("txtUserID.Size"), System.Drawing.Size)
        Me.txtUserID.TabIndex = CType(resources.GetObject("txtUserID.TabIndex"), Integer)
        Me.txtUserID.TabStop = False
        Me.txtUserID.Text = resources.GetString("txtUserID.Text")
        Me.txtUserID.TextAlign = CType(resources.GetObject("txtUserID.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.txtUserID.Visible = CType(resources.GetObject("txtUserID.Visible"), Boolean)
        Me.txtUserID.WordWrap = CType(resources.GetObject("txtUserID.WordWrap"), Boolean)
        '
        'txtStationID
        '
        Me.txtStationID.AccessibleDescription = CType(resources.GetObject("txtStationID.AccessibleDescription"), String)
        Me.txtStationID.AccessibleName = CType(resources.GetObject("txtStationID.AccessibleName"), String)
        Me.txtStationID.Anchor = CType(resources.GetObject("txtStationID.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.txtStationID.AutoSize = CType(resources.GetObject("txtStationID.AutoSize"), Boolean)
        Me.txtStationID.BackgroundImage = CType(resources.GetObject("txtStationID.BackgroundImage"), System.Drawing.Image)
        Me.txtStationID.Dock = CType(resources.GetObject("txtStationID.Dock"), System.Windows.Forms.DockStyle)
        Me.txtStationID.Enabled = CType(resources.GetObject("txtStationID.Enabled"), Boolean)
        Me.txtStationID.Font = CType(resources.GetObject("txtStationID.Font"), System.Drawing.Font)
        Me.txtStationID.ImeMode = CType(resources.GetObject("txtStationID.ImeMode"), System.Windows.Forms.ImeMode)
        Me.txtStationID.Location = CType(resources.GetObject("txtStationID.Location"), System.Drawing.Point)
        Me.txtStationID.MaxLength = CType(resources.GetObject("txtStationID.MaxLength"), Integer)
        Me.txtStationID.Multiline = CType(resources.GetObject("txtStationID.Multiline"), Boolean)
        Me.txtStationID.Name = "txtStationID"
        Me.txtStationID.PasswordChar = CType(resources.GetObject("txtStationID.PasswordChar"), Char)
        Me.txtStationID.ReadOnly = True
        Me.txtStationID.RightToLeft = CType(resources.GetObject("txtStationID.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.txtStationID.ScrollBars = CType(resources.GetObject("txtStationID.ScrollBars"), System.Windows.Forms.ScrollBars)
        Me.txtStationID.Size = CType(resources.GetObject("txtStationID.Size"), System.Drawing.Size)
        Me.txtStationID.TabIndex = CType(resources.GetObject("txtStationID.TabIndex"), Integer)
        Me.txtStationID.TabStop = False
        Me.txtStationID.Text = resources.GetString("txtStationID.Text")
        Me.txtStationID.TextAlign = CType(resources.GetObject("txtStationID.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.txtStationID.Visible = CType(resources.GetObject("txtStationID.Visible"), Boolean)
        Me.txtStationID.WordWrap = CType(resources.GetObject("txtStationID.WordWrap"), Boolean)
        '
        'txtSerialNo
        '
        Me.txtSerialNo.AccessibleDescription = CType(resources.GetObject("txtSerialNo.AccessibleDescription"), String)
        Me.txtSerialNo.AccessibleName = CType(resources.GetObject("txtSerialNo.AccessibleName"), String)
        Me.txtSerialNo.Anchor = CType(resources.GetObject("txtSerialNo.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.txtSerialNo.AutoSize = CType(resources.GetObject("txtSerialNo.AutoSize"), Boolean)
        Me.txtSerialNo.BackgroundImage = CType(resources.GetObject("txtSerialNo.BackgroundImage"), System.Drawing.Image)
        Me.txtSerialNo.Dock = CType(resources.GetObject("txtSerialNo.Dock"), System.Windows.Forms.DockStyle)
        Me.txtSerialNo.Enabled = CType(resources.GetObject("txtSerialNo.Enabled"), Boolean)
        Me.txtSerialNo.Font = CType(resources.GetObject("txtSerialNo.Font"), System.Drawing.Font)
        Me.txtSerialNo.ImeMode = CType(resources.GetObject("txtSerialNo.ImeMode"), System.Windows.Forms.ImeMode)
        Me.txtSerialNo.Location = CType(resources.GetObject("txtSerialNo.Location"), System.Drawing.Point)
        Me.txtSerialNo.MaxLength = CType(resources.GetObject("txtSerialNo.MaxLength"), Integer)
        Me.txtSerialNo.Multiline = CType(resources.GetObject("txtSerialNo.Multiline"), Boolean)
        Me.txtSerialNo.Name = "txtSerialNo"
        Me.txtSerialNo.PasswordChar = CType(resources.GetObject("txtSerialNo.PasswordChar"), Char)
        Me.txtSerialNo.ReadOnly = True
        Me.txtSerialNo.RightToLeft = CType(resources.GetObject("txtSerialNo.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.txtSerialNo.ScrollBars = CType(resources.GetObject("txtSerialNo.ScrollBars"), System.Windows.Forms.ScrollBars)
        Me.txtSerialNo.Size = CType(resources.GetObject("txtSerialNo.Size"), System.Drawing.Size)
        Me.txtSerialNo.TabIndex = CType(resources.GetObject("txtSerialNo.TabIndex"), Integer)
        Me.txtSerialNo.TabStop = False
        Me.txtSerialNo.Text = resources.GetString("txtSerialNo.Text")
        Me.txtSerialNo.TextAlign = CType(resources.GetObject("txtSerialNo.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.txtSerialNo.Visible = CType(resources.GetObject("txtSerialNo.Visible"), Boolean)
        Me.txtSerialNo.WordWrap = CType(resources.GetObject("txtSerialNo.WordWrap"), Boolean)
        '
        'lblStationID
        '
        Me.lblStationID.AccessibleDescription = CType(resources.GetObject("lblStationID.AccessibleDescription"), String)
        Me.lblStationID.AccessibleName = CType(resources.GetObject("lblStationID.AccessibleName"), String)
        Me.lblStationID.Anchor = CType(resources.GetObject("lblStationID.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblStationID.AutoSize = CType(resources.GetObject("lblStationID.AutoSize"), Boolean)
        Me.lblStationID.Dock = CType(resources.GetObject("lblStationID.Dock"), System.Windows.Forms.DockStyle)
        Me.lblStationID.Enabled = CType(resources.GetObject("lblStationID.Enabled"), Boolean)
        Me.lblStationID.Font = CType(resources.GetObject("lblStationID.Font"), System.Drawing.Font)
        Me.lblStationID.Image = CType(resources.GetObject("lblStationID.Image"), System.Drawing.Image)
        Me.lblStationID.ImageAlign = CType(resources.GetObject("lblStationID.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblStationID.ImageIndex = CType(resources.GetObject("lblStationID.ImageIndex"), Integer)
        Me.lblStationID.ImeMode = CType(resources.GetObject("lblStationID.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblStationID.Location = CType(resources.GetObject("lblStationID.Location"), System.Drawing.Point)
        Me.lblStationID.Name = "lblStationID"
        Me.lblStationID.RightToLeft = CType(resources.GetObject("lblStationID.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblStationID.Size = CType(resources.GetObject("lblStationID.Size"), System.Drawing.Size)
        Me.lblStationID.TabIndex = CType(resources.GetObject("lblStationID.TabIndex"), Integer)
        Me.lblStationID.Text = resources.GetString("lblStationID.Text")
        Me.lblStationID.TextAlign = CType(resources.GetObject("lblStationID.TextAlign"), System.Drawing.ContentAlignment)
        Me.lblStationID.Visible = CType(resources.GetObject("lblStationID.Visible"), Boolean)
        '
        'lblSerialNo
        '
        Me.lblSerialNo.AccessibleDescription = CType(resources.GetObject("lblSerialNo.AccessibleDescription"), String)
        Me.lblSerialNo.AccessibleName = CType(resources.GetObject("lblSerialNo.AccessibleName"), String)
        Me.lblSerialNo.Anchor = CType(resources.GetObject("lblSerialNo.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblSerialNo.AutoSize = CType(resources.GetObject("lblSerialNo.AutoSize"), Boolean)
        Me.lblSerialNo.Dock = CType(resources.GetObject("lblSerialNo.Dock"), System.Windows.Forms.DockStyle)
        Me.lblSerialNo.Enabled = CType(resources.GetObject("lblSerialNo.Enabled"), Boolean)
        Me.lblSerialNo.Font = CType(resources.GetObject("lblSerialNo.Font"), System.Drawing.Font)
        Me.lblSerialNo.Image = CType(resources.GetObject("lblSerialNo.Image"), System.Drawing.Image)
        Me.lblSerialNo.ImageAlign = CType(resources.GetObject("lblSerialNo.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblSerialNo.ImageIndex = CType(resources.GetObject("lblSerialNo.ImageIndex"), Integer)
        Me.lblSerialNo.ImeMode = CType(resources.GetObject("lblSerialNo.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblSerialNo.Location = CType(resources.GetObject("lblSerialNo.Location"), System.Drawing.Point)
        Me.lblSerialNo.Name = "lblSerialNo"
        Me.lblSerialNo.RightToLeft = CType(resources.GetObject("lblSerialNo.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblSerialNo.Size = CType(resources.GetObject("lblSerialNo.Size"), System.Drawing.Size)
        Me.lblSerialNo.TabIndex = CType(resources.GetObject("lblSerialNo.TabIndex"), Integer)
        Me.lblSerialNo.Text = resources.GetString("lblSerialNo.Text")
        Me.lblSerialNo.TextAlign = CType(resources.GetObject("lblSerialNo.TextAlign"), System.Drawing.ContentAlignment)
        Me.lblSerialNo.Visible = CType(resources.GetObject("lblSerialNo.Visible"), Boolean)
        '
        'lblDateTime
        '
        Me.lblDateTime.AccessibleDescription = CType(resources.GetObject("lblDateTime.AccessibleDescription"), String)
        Me.lblDateTime.AccessibleName = CType(resources.GetObject("lblDateTime.AccessibleName"), String)
        Me.lblDateTime.Anchor = CType(resources.GetObject("lblDateTime.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lblDateTime.AutoSize = CType(resources.GetObject("lblDateTime.AutoSize"), Boolean)
        Me.lblDateTime.Dock = CType(resources.GetObject("lblDateTime.Dock"), System.Windows.Forms.DockStyle)
        Me.lblDateTime.Enabled = CType(resources.GetObject("lblDateTime.Enabled"), Boolean)
        Me.lblDateTime.Font = CType(resources.GetObject("lblDateTime.Font"), System.Drawing.Font)
        Me.lblDateTime.Image = CType(resources.GetObject("lblDateTime.Image"), System.Drawing.Image)
        Me.lblDateTime.ImageAlign = CType(resources.GetObject("lblDateTime.ImageAlign"), System.Drawing.ContentAlignment)
        Me.lblDateTime.ImageIndex = CType(resources.GetObject("lblDateTime.ImageIndex"), Integer)
        Me.lblDateTime.ImeMode = CType(resources.GetObject("lblDateTime.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lblDateTime.Location = CType(resources.GetObject("lblDateTime.Location"), System.Drawing.Point)
        Me.lblDateTime.Name = "lblDateTime"
        Me.lblDateTime.RightToLeft = CType(resources.GetObject("lblDateTime.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lblDateTime.Size = CType(resources.GetObject("lblDateTime.Size"), System.Drawing.Size)
        Me.lblDateTime.TabIndex = CType(resources.GetObject("lblDateTime.TabIndex"), Integer)
        Me.lblDateTime.Text = resources.GetString("lblDateTime.Text")
        Me.lblDateTime.TextAlign = CType(resources.GetObject("lblDateTime.TextAlign"), System.Drawing.ContentAlignment)
        Me.lblDateTime.Visible = CType(resources.GetObject("lblDateTime.Visible"), Boolean)
        '
        'txtDateTime
        '
        Me.txtDateTime.AccessibleDescription = CType(resources.GetObject("txtDateTime.AccessibleDescription"), String)
        Me.txtDateTime.AccessibleName = CType(resources.GetObject("txtDateTime.AccessibleName"), String)
        Me.txtDateTime.Anchor = CType(resources.GetObject("txtDateTime.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.txtDateTime.AutoSize = CType(resources.GetObject("txtDateTime.AutoSize"), Boolean)
        Me.txtDateTime.BackgroundImage = CType(resources.GetObject("txtDateTime.BackgroundImage"), System.Drawing.Image)
        Me.txtDateTime.Dock = CType(resources.GetObject("txtDateTime.Dock"), System.Windows.Forms.DockStyle)
        Me.txtDateTime.Enabled = CType(resources.GetObject("txtDateTime.Enabled"), Boolean)
        Me.txtDateTime.Font = CType(resources.GetObject("txtDateTime.Font"), System.Drawing.Font)
        Me.txtDateTime.ImeMode = CType(resources.GetObject("txtDateTime.ImeMode"), System.Windows.Forms.ImeMode)
        Me.txtDateTime.Location = CType(resources.GetObject("txtDateTime.Location"), System.Drawing.Point)
        Me.txtDateTime.MaxLength = CType(resources.GetObject("txtDateTime.MaxLength"), Integer)
        Me.txtDateTime.Multiline = CType(resources.GetObject("txtDateTime.Multiline"), Boolean)
        Me.txtDateTime.Name = "txtDateTime"
        Me.txtDateTime.PasswordChar = CType(resources.GetObject("txtDateTime.PasswordChar"), Char)
        Me.txtDateTime.ReadOnly = True
        Me.txtDateTime.RightToLeft = CType(resources.GetObject("txtDateTime.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.txtDateTime.ScrollBars = CType(resources.GetObject("txtDateTime.ScrollBars"), System.Windows.Forms.ScrollBars)
        Me.txtDateTime.Size = CType(resources.GetObject("txtDateTime.Size"), System.Drawing.Size)
        Me.txtDateTime.TabIndex = CType(resources.GetObject("txtDateTime.TabIndex"), Integer)
        Me.txtDateTime.TabStop = False
        Me.txtDateTime.Text = resources.GetString("txtDateTime.Text")
        Me.txtDateTime.TextAlign = CType(resources.GetObject("txtDateTime.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.txtDateTime.Visible = CType(resources.GetObject("txtDateTime.Visible"), Boolean)
        Me.txtDateTime.WordWrap = CType(resources.GetObject("txtDateTime.WordWrap"), Boolean)
        '
        'pnlOperator
        '
        Me.pnlOperator.AccessibleDescription = CType(resources.GetObject("pnlOperator.AccessibleDescription"), String)
        Me.pnlOperator.AccessibleName = CType(resources.GetObject("pnlOperator.AccessibleName"), String)
        Me.pnlOperator.Anchor = CType(resources.GetObject("pnlOperator.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.pnlOperator.AutoScroll = CType(resources.GetObject("pnlOperator.AutoScroll"), Boolean)
        Me.pnlOperator.AutoScrollMargin = CType(resources.GetObject("pnlOperator.AutoScrollMargin"), System.Drawing.Size)
        Me.pnlOperator.AutoScrollMinSize = CType(resources.GetObject("pnlOperator.AutoScrollMinSize"), System.Drawing.Size)
        Me.pnlOperator.BackgroundImage = CType(resources.GetObject("pnlOperator.BackgroundImage"), System.Drawing.Image)
        Me.pnlOperator.Controls.AddRange(New System.Windows.Forms.Control() {Me.txtOperator, Me.Label1})
        Me.pnlOperator.Dock = CType(resources.GetObject("pnlOperator.Dock"), System.Windows.Forms.DockStyle)
        Me.pnlOperator.Enabled = CType(resources.GetObject("pnlOperator.Enabled"), Boolean)
        Me.pnlOperator.Font = CType(resources.GetObject("pnlOperator.Font"), System.Drawing.Font)
        Me.pnlOperator.ImeMode = CType(resources.GetObject("pnlOperator.ImeMode"), System.Windows.Forms.ImeMode)
        Me.pnlOperator.Location = CType(resources.GetObject("pnlOperator.Location"), System.Drawing.Point)
        Me.pnlOperator.Name = "pnlOperator"
        Me.pnlOperator.RightToLeft = CType(resources.GetObject("pnlOperator.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.pnlOperator.Size = CType(resources.GetObject("pnlOperator.Size"), System.Drawing.Size)
        Me.pnlOperator.TabIndex = CType(resources.GetObject("pnlOperator.TabIndex"), Integer)
        Me.pnlOperator.Text = resources.GetString("pnlOperator.Text")
        Me.pnlOperator.Visible = CType(resources.GetObject("pnlOperator.Visible"), Boolean)
        '
        'txtOperator
        '
        Me.txtOperator.AccessibleDescription = CType(resources.GetObject("txtOperator.AccessibleDescription"), String)
        Me.txtOperator.AccessibleName = CType(resources.GetObject("txtOperator.AccessibleName"), String)
        Me.txtOperator.Anchor = CType(resources.GetObject("txtOperator.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.txtOperator.AutoSize = CType(resources.GetObject("txtOperator.AutoSize"), Boolean)
        Me.txtOperator.BackgroundImage = CType(resources.GetObject("txtOperator.BackgroundImage"), System.Drawing.Image)
        Me.txtOperator.Dock = CType(resources.GetObject("txtOperator.Dock"), System.Windows.Forms.DockStyle)
        Me.txtOperator.Enabled = CType(resources.GetObject("txtOperator.Enabled"), Boolean)
        Me.txtOperator.Font = CType(resources.GetObject("txtOperator.Font"), System.Drawing.Font)
        Me.txtOperator.ImeMode = CType(resources.GetObject("txtOperator.ImeMode"), System.Windows.Forms.ImeMode)
        Me.txtOperator.Location = CType(resources.GetObject("txtOperator.Location"), System.Drawing.Point)
        Me.txtOperator.MaxLength = CType(resources.GetObject("txtOperator.MaxLength"), Integer)
        Me.txtOperator.Multiline = CType(resources.GetObject("txtOperator.Multiline"), Boolean)
        Me.txtOperator.Name = "txtOperator"
        Me.txtOperator.PasswordChar = CType(resources.GetObject("txtOperator.PasswordChar"), Char)
        Me.txtOperator.ReadOnly = True
        Me.txtOperator.RightToLeft = CType(resources.GetObject("txtOperator.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.txtOperator.ScrollBars = CType(resources.GetObject("txtOperator.ScrollBars"), System.Windows.Forms.ScrollBars)
        Me.txtOperator.Size = CType(resources.GetObject("txtOperator.Size"), System.Drawing.Size)
        Me.txtOperator.TabIndex = CType(resources.GetObject("txtOperator.TabIndex"), Integer)
        Me.txtOperator.TabStop = False
        Me.txtOperator.Text = resources.GetString("txtOperator.Text")
        Me.txtOperator.TextAlign = CType(resources.GetObject("txtOperator.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.txtOperator.Visible = CType(resources.GetObject("txtOperator.Visible"), Boolean)
        Me.txtOperator.WordWrap = CType(resources.GetObject("txtOperator.WordWrap"), Boolean)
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
        'pnlPrint
        '
        Me.pnlPrint.AccessibleDescription = CType(resources.GetObject("pnlPrint.AccessibleDescription"), String)
        Me.pnlPrint.AccessibleName = CType(resources.GetObject("pnlPrint.AccessibleName"), String)
        Me.pnlPrint.Anchor = CType(resources.GetObject("pnlPrint.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.pnlPrint.AutoScroll = CType(resources.GetObject("pnlPrint.AutoScroll"), Boolean)
        Me.pnlPrint.AutoScrollMargin = CType(resources.GetObject("pnlPrint.AutoScrollMargin"), System.Drawing.Size)
        Me.pnlPrint.AutoScrollMinSize = CType(resources.GetObject("pnlPrint.AutoScrollMinSize"), System.Drawing.Size)
        Me.pnlPrint.BackgroundImage = CType(resources.GetObject("pnlPrint.BackgroundImage"), System.Drawing.Image)
        Me.pnlPrint.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnPrint})
        Me.pnlPrint.Dock = CType(resources.GetObject("pnlPrint.Dock"), System.Windows.Forms.DockStyle)
        Me.pnlPrint.Enabled = CType(resources.GetObject("pnlPrint.Enabled"), Boolean)
        Me.pnlPrint.Font = CType(resources.GetObject("pnlPrint.Font"), System.Drawing.Font)
        Me.pnlPrint.ImeMode = CType(resources.GetObject("pnlPrint.ImeMode"), System.Windows.Forms.ImeMode)
        Me.pnlPrint.Location = CType(resources.GetObject("pnlPrint.Location"), System.Drawing.Point)
        Me.pnlPrint.Name = "pnlPrint"
        Me.pnlPrint.RightToLeft = CType(resources.GetObject("pnlPrint.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.pnlPrint.Size = CType(resources.GetObject("pnlPrint.Size"), System.Drawing.Size)
        Me.pnlPrint.TabIndex = CType(resources.GetObject("pnlPrint.TabIndex"), Integer)
        Me.pnlPrint.Text = resources.GetString("pnlPrint.Text")
        Me.pnlPrint.Visible = CType(resources.GetObject("pnlPrint.Visible"), Boolean)
        '
        'btnPrint
        '
        Me.btnPrint.AccessibleDescription = CType(resources.GetObject("btnPrint.AccessibleDescription"), String)
        Me.btnPrint.AccessibleName = CType(resources.GetObject("btnPrint.AccessibleName"), String)
        Me.btnPrint.Anchor = CType(resources.GetObject("btnPrint.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.btnPrint.BackgroundImage = CType(resources.GetObject("btnPrint.BackgroundImage"), System.Drawing.Image)
        Me.btnPrint.Dock = CType(resources.GetObject("btnPrint.Dock"), System.Windows.Forms.DockStyle)
        Me.btnPrint.Enabled = CType(resources.GetObject("btnPrint.Enabled"), Boolean)
        Me.btnPrint.FlatStyle = CType(resources.GetObject("btnPrint.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.btnPrint.Font = CType(resources.GetObject("btnPrint.Font"), System.Drawing.Font)
        Me.btnPrint.Image = CType(resources.GetObject("btnPrint.Image"), System.Drawing.Bitmap)
        Me.btnPrint.ImageAlign = CType(resources.GetObject("btnPrint.ImageAlign"), System.Drawing.ContentAlignment)
        Me.btnPrint.ImageIndex = CType(resources.GetObject("btnPrint.ImageIndex"), Integer)
        Me.btnPrint.ImeMode = CType(resources.GetObject("btnPrint.ImeMode"), System.Windows.Forms.ImeMode)
        Me.btnPrint.Location = CType(resources.GetObject("btnPrint.Location"), System.Drawing.Point)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.RightToLeft = CType(resources.GetObject("btnPrint.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.btnPrint.Size = CType(resources.GetObject("btnPrint.Size"), System.Drawing.Size)
        Me.btnPrint.TabIndex = CType(resources.GetObject("btnPrint.TabIndex"), Integer)
        Me.btnPrint.Text = resources.GetString("btnPrint.Text")
        Me.btnPrint.TextAlign = CType(resources.GetObject("btnPrint.TextAlign"), System.Drawing.ContentAlignment)
        Me.btnPrint.Visible = CType(resources.GetObject("btnPrint.Visible"), Boolean)
        '
        'txtMemo
        '
        Me.txtMemo.AccessibleDescription = CType(resources.GetObject("txtMemo.AccessibleDescription"), String)
        Me.txtMemo.AccessibleName = CType(resources.GetObject("txtMemo.AccessibleName"), String)
        Me.txtMemo.Anchor = CType(resources.GetObject("txtMemo.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.txtMemo.AutoSize = CType(resources.GetObject("txtMemo.AutoSize"), Boolean)
        Me.txtMemo.BackgroundImage = CType(resources.GetObject("txtMemo.BackgroundImage"), System.Drawing.Image)
        Me.txtMemo.Dock = CType(resources.GetObject("txtMemo.Dock"), System.Windows.Forms.DockStyle)
        Me.txtMemo.Enabled = CType(resources.GetObject("txtMemo.Enabled"), Boolean)
        Me.txtMemo.Font = CType(resources.GetObject("txtMemo.Font"), System.Drawing.Font)
        Me.txtMemo.ImeMode = CType(resources.GetObject("txtMemo.ImeMode"), System.Windows.Forms.ImeMode)
        Me.txtMemo.Location = CType(resources.GetObject("txtMemo.Location"), System.Drawing.Point)
        Me.txtMemo.MaxLength = CType(resources.GetObject("txtMemo.MaxLength"), Integer)
        Me.txtMemo.Multiline = CType(resources.GetObject("txtMemo.Multiline"), Boolean)
        Me.txtMemo.Name = "txtMemo"
        Me.txtMemo.PasswordChar = CType(resources.GetObject("txtMemo.PasswordChar"), Char)
        Me.txtMemo.ReadOnly = True
        Me.txtMemo.RightToLeft = CType(resources.GetObject("txtMemo.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.txtMemo.ScrollBars = CType(resources.GetObject("txtMemo.ScrollBars"), System.Windows.Forms.ScrollBars)
        Me.txtMemo.Size = CType(resources.GetObject("txtMemo.Size"), System.Drawing.Size)
        Me.txtMemo.TabIndex = CType(resources.GetObject("txtMemo.TabIndex"), Integer)
        Me.txtMemo.Text = resources.GetString("txtMemo.Text")
        Me.txtMemo.TextAlign = CType(resources.GetObject("txtMemo.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.txtMemo.Visible = CType(resources.GetObject("txtMemo.Visible"), Boolean)
        Me.txtMemo.WordWrap = CType(resources.GetObject("txtMemo.WordWrap"), Boolean)
        '
        'LogHeader
        '
        Me.AccessibleDescription = CType(resources.GetObject("$this.AccessibleDescription"), String)
        Me.AccessibleName = CType(resources.GetObject("$this.AccessibleName"), String)
        Me.Anchor = CType(resources.GetObject("$this.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.AutoScroll = CType(resources.GetObject("$this.AutoScroll"), Boolean)
        Me.AutoScrollMargin = CType(resources.GetObject("$this.AutoScrollMargin"), System.Drawing.Size)
        Me.AutoScrollMinSize = CType(resources.GetObject("$this.AutoScrollMinSize"), System.Drawing.Size)
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.txtMemo, Me.lvwSensor, Me.lblUserID, Me.txtUserID, Me.txtStationID, Me.txtSerialNo, Me.lblStationID, Me.lblSerialNo, Me.lblDateTime, Me.txtDateTime, Me.pnlHistoryDetailTrend, Me.pnlOperator, Me.pnlPrint})
        Me.Dock = CType(resources.GetObject("$this.Dock"), System.Windows.Forms.DockStyle)
        Me.Enabled = CType(resources.GetObject("$this.Enabled"), Boolean)
        Me.Font = CType(resources.GetObject("$this.Font"), System.Drawing.Font)
        Me.ImeMode = CType(resources.GetObject("$this.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Location = CType(resources.GetObject("$this.Location"), System.Drawing.Point)
        Me.Name = "LogHeader"
        Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Size = CType(resources.GetObject("$this.Size"), System.Drawing.Size)
        Me.TabIndex = CType(resources.GetObject("$this.TabIndex"), Integer)
        Me.Visible = CType(resources.GetObject("$this.Visible"), Boolean)
        Me.pnlHistoryDetailTrend.ResumeLayout(False)
        Me.pnlOperator.ResumeLayout(False)
        Me.pnlPrint.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
