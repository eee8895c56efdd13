Option Strict On
Option Explicit On 

Partial Public Class frmLog
    Inherits System.Windows.Forms.Form

#Region " Windows フォーム デザイナで生成されたコード "

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmLog))
        Me.lvwHistory = New System.Windows.Forms.ListView
        Me.mnuList = New System.Windows.Forms.ContextMenu
        Me.mniDeleteList = New System.Windows.Forms.MenuItem
        Me.ilsHistory = New System.Windows.Forms.ImageList(Me.components)
        Me.tvwHistory = New System.Windows.Forms.TreeView
        Me.mnuTree = New System.Windows.Forms.ContextMenu
        Me.mniDeleteTree = New System.Windows.Forms.MenuItem
        Me.pnlCondition = New System.Windows.Forms.Panel
        Me.grpBase = New System.Windows.Forms.GroupBox
        Me.rdbType = New System.Windows.Forms.RadioButton
        Me.rdbDate = New System.Windows.Forms.RadioButton
        Me.chkSerialNo = New System.Windows.Forms.CheckBox
        Me.chkStationID = New System.Windows.Forms.CheckBox
        Me.chkUserID = New System.Windows.Forms.CheckBox
        Me.pnlLeft = New System.Windows.Forms.Panel
        Me.pnlRight = New System.Windows.Forms.Panel
        Me.splListDetail = New System.Windows.Forms.Splitter
        Me.pnlDetail = New System.Windows.Forms.Panel
        Me.lhdHeader = New CalibrationStation.LogHeader
        Me.lvwPrint = New System.Windows.Forms.ListView
        Me.chdSerialNo = New System.Windows.Forms.ColumnHeader
        Me.chdStationID = New System.Windows.Forms.ColumnHeader
        Me.chdUserID = New System.Windows.Forms.ColumnHeader
        Me.chdModel = New System.Windows.Forms.ColumnHeader
        Me.chdDate = New System.Windows.Forms.ColumnHeader
        Me.chdJudge = New System.Windows.Forms.ColumnHeader
        Me.chdBefore1 = New System.Windows.Forms.ColumnHeader
        Me.chdAfter1 = New System.Windows.Forms.ColumnHeader
        Me.chdBefore2 = New System.Windows.Forms.ColumnHeader
        Me.chdAfter2 = New System.Windows.Forms.ColumnHeader
        Me.chdBefore3 = New System.Windows.Forms.ColumnHeader
        Me.chdAfter3 = New System.Windows.Forms.ColumnHeader
        Me.chdBefore4 = New System.Windows.Forms.ColumnHeader
        Me.chdAfter4 = New System.Windows.Forms.ColumnHeader
        Me.chdBefore5 = New System.Windows.Forms.ColumnHeader
        Me.chdAfter5 = New System.Windows.Forms.ColumnHeader
        Me.lvwPrintTest = New System.Windows.Forms.ListView
        Me.chdSno = New System.Windows.Forms.ColumnHeader
        Me.chdStn = New System.Windows.Forms.ColumnHeader
        Me.chdUser = New System.Windows.Forms.ColumnHeader
        Me.chdMdl = New System.Windows.Forms.ColumnHeader
        Me.chdDt = New System.Windows.Forms.ColumnHeader
        Me.chdJdg = New System.Windows.Forms.ColumnHeader
        Me.chdCon1 = New System.Windows.Forms.ColumnHeader
        Me.chdRst1 = New System.Windows.Forms.ColumnHeader
        Me.chdCon2 = New System.Windows.Forms.ColumnHeader
        Me.chdRst2 = New System.Windows.Forms.ColumnHeader
        Me.chdCon3 = New System.Windows.Forms.ColumnHeader
        Me.chdRst3 = New System.Windows.Forms.ColumnHeader
        Me.chdCon4 = New System.Windows.Forms.ColumnHeader
        Me.chdRst4 = New System.Windows.Forms.ColumnHeader
        Me.chdCon5 = New System.Windows.Forms.ColumnHeader
        Me.chdRst5 = New System.Windows.Forms.ColumnHeader
        Me.pnlBase = New System.Windows.Forms.Panel
        Me.splLeftRight = New System.Windows.Forms.Splitter
        Me.btnClose = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.btnPrint = New System.Windows.Forms.Button
        Me.btnClipBoard = New System.Windows.Forms.Button
        Me.pnlButton = New System.Windows.Forms.Panel
        Me.btnReport = New System.Windows.Forms.Button
        Me.pnlCondition.SuspendLayout()
        Me.grpBase.SuspendLayout()
        Me.pnlLeft.SuspendLayout()
        Me.pnlRight.SuspendLayout()
        Me.pnlDetail.SuspendLayout()
        Me.pnlBase.SuspendLayout()
        Me.pnlButton.SuspendLayout()
        Me.SuspendLayout()
        '
        'lvwHistory
        '
        Me.lvwHistory.AccessibleDescription = CType(resources.GetObject("lvwHistory.AccessibleDescription"), String)
        Me.lvwHistory.AccessibleName = CType(resources.GetObject("lvwHistory.AccessibleName"), String)
        Me.lvwHistory.Alignment = CType(resources.GetObject("lvwHistory.Alignment"), System.Windows.Forms.ListViewAlignment)
        Me.lvwHistory.Anchor = CType(resources.GetObject("lvwHistory.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lvwHistory.BackgroundImage = CType(resources.GetObject("lvwHistory.BackgroundImage"), System.Drawing.Image)
        Me.lvwHistory.ContextMenu = Me.mnuList
        Me.lvwHistory.Dock = CType(resources.GetObject("lvwHistory.Dock"), System.Windows.Forms.DockStyle)
        Me.lvwHistory.Enabled = CType(resources.GetObject("lvwHistory.Enabled"), Boolean)
        Me.lvwHistory.Font = CType(resources.GetObject("lvwHistory.Font"), System.Drawing.Font)
        Me.lvwHistory.FullRowSelect = True
        Me.lvwHistory.ImeMode = CType(resources.GetObject("lvwHistory.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lvwHistory.LabelWrap = CType(resources.GetObject("lvwHistory.LabelWrap"), Boolean)
        Me.lvwHistory.Location = CType(resources.GetObject("lvwHistory.Location"), System.Drawing.Point)
        Me.lvwHistory.MultiSelect = False
        Me.lvwHistory.Name = "lvwHistory"
        Me.lvwHistory.RightToLeft = CType(resources.GetObject("lvwHistory.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lvwHistory.Size = CType(resources.GetObject("lvwHistory.Size"), System.Drawing.Size)
        Me.lvwHistory.SmallImageList = Me.ilsHistory
        Me.lvwHistory.TabIndex = CType(resources.GetObject("lvwHistory.TabIndex"), Integer)
        Me.lvwHistory.Text = resources.GetString("lvwHistory.Text")
        Me.lvwHistory.View = System.Windows.Forms.View.Details
        Me.lvwHistory.Visible = CType(resources.GetObject("lvwHistory.Visible"), Boolean)
        '
        'mnuList
        '
        Me.mnuList.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mniDeleteList})
        Me.mnuList.RightToLeft = CType(resources.GetObject("mnuList.RightToLeft"), System.Windows.Forms.RightToLeft)
        '
        'mniDeleteList
        '
        Me.mniDeleteList.Enabled = CType(resources.GetObject("mniDeleteList.Enabled"), Boolean)
        Me.mniDeleteList.Index = 0
        Me.mniDeleteList.Shortcut = CType(resources.GetObject("mniDeleteList.Shortcut"), System.Windows.Forms.Shortcut)
        Me.mniDeleteList.ShowShortcut = CType(resources.GetObject("mniDeleteList.ShowShortcut"), Boolean)
        Me.mniDeleteList.Text = resources.GetString("mniDeleteList.Text")
        Me.mniDeleteList.Visible = CType(resources.GetObject("mniDeleteList.Visible"), Boolean)
        '
        'ilsHistory
        '
        Me.ilsHistory.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ilsHistory.ImageSize = CType(resources.GetObject("ilsHistory.ImageSize"), System.Drawing.Size)
        Me.ilsHistory.TransparentColor = System.Drawing.Color.Transparent
        '
        'tvwHistory
        '
        Me.tvwHistory.AccessibleDescription = CType(resources.GetObject("tvwHistory.AccessibleDescription"), String)
        Me.tvwHistory.AccessibleName = CType(resources.GetObject("tvwHistory.AccessibleName"), String)
        Me.tvwHistory.Anchor = CType(resources.GetObject("tvwHistory.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.tvwHistory.BackgroundImage = CType(resources.GetObject("tvwHistory.BackgroundImage"), System.Drawing.Image)
        Me.tvwHistory.ContextMenu = Me.mnuTree
        Me.tvwHistory.Dock = CType(resources.GetObject("tvwHistory.Dock"), System.Windows.Forms.DockStyle)
        Me.tvwHistory.Enabled = CType(resources.GetObject("tvwHistory.Enabled"), Boolean)
        Me.tvwHistory.Font = CType(resources.GetObject("tvwHistory.Font"), System.Drawing.Font)
        Me.tvwHistory.FullRowSelect = True
        Me.tvwHistory.HideSelection = False
        Me.tvwHistory.ImageIndex = CType(resources.GetObject("tvwHistory.ImageIndex"), Integer)
        Me.tvwHistory.ImageList = Me.ilsHistory
        Me.tvwHistory.ImeMode = CType(resources.GetObject("tvwHistory.ImeMode"), System.Windows.Forms.ImeMode)
        Me.tvwHistory.Indent = CType(resources.GetObject("tvwHistory.Indent"), Integer)
        Me.tvwHistory.ItemHeight = CType(resources.GetObject("tvwHistory.ItemHeight"), Integer)
        Me.tvwHistory.Location = CType(resources.GetObject("tvwHistory.Location"), System.Drawing.Point)
        Me.tvwHistory.Name = "tvwHistory"
        Me.tvwHistory.RightToLeft = CType(resources.GetObject("tvwHistory.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.tvwHistory.SelectedImageIndex = CType(resources.GetObject("tvwHistory.SelectedImageIndex"), Integer)
        Me.tvwHistory.Size = CType(resources.GetObject("tvwHistory.Size"), System.Drawing.Size)
        Me.tvwHistory.TabIndex = CType(resources.GetObject("tvwHistory.TabIndex"), Integer)
        Me.tvwHistory.Text = resources.GetString("tvwHistory.Text")
        Me.tvwHistory.Visible = CType(resources.GetObject("tvwHistory.Visible"), Boolean)
        '
        'mnuTree
        '
        Me.mnuTree.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mniDeleteTree})
        Me.mnuTree.RightToLeft = CType(resources.GetObject("mnuTree.RightToLeft"), System.Windows.Forms.RightToLeft)
        '
        'mniDeleteTree
        '
        Me.mniDeleteTree.Enabled = CType(resources.GetObject("mniDeleteTree.Enabled"), Boolean)
        Me.mniDeleteTree.Index = 0
        Me.mniDeleteTree.Shortcut = CType(resources.GetObject("mniDeleteTree.Shortcut"), System.Windows.Forms.Shortcut)
        Me.mniDeleteTree.ShowShortcut = CType(resources.GetObject("mniDeleteTree.ShowShortcut"), Boolean)
        Me.mniDeleteTree.Text = resources.GetString("mniDeleteTree.Text")
        Me.mniDeleteTree.Visible = CType(resources.GetObject("mniDeleteTree.Visible"), Boolean)
        '
        'pnlCondition
        '
        Me.pnlCondition.AccessibleDescription = CType(resources.GetObject("pnlCondition.AccessibleDescription"), String)
        Me.pnlCondition.AccessibleName = CType(resources.GetObject("pnlCondition.AccessibleName"), String)
        Me.pnlCondition.Anchor = CType(resources.GetObject("pnlCondition.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.pnlCondition.AutoScroll = CType(resources.GetObject("pnlCondition.AutoScroll"), Boolean)
        Me.pnlCondition.AutoScrollMargin = CType(resources.GetObject("pnlCondition.AutoScrollMargin"), System.Drawing.Size)
        Me.pnlCondition.AutoScrollMinSize = CType(resources.GetObject("pnlCondition.AutoScrollMinSize"), System.Drawing.Size)
        Me.pnlCondition.BackgroundImage = CType(resources.GetObject("pnlCondition.BackgroundImage"), System.Drawing.Image)
        Me.pnlCondition.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlCondition.Controls.AddRange(New System.Windows.Forms.Control() {Me.grpBase, Me.chkSerialNo, Me.chkStationID, Me.chkUserID})
        Me.pnlCondition.Dock = CType(resources.GetObject("pnlCondition.Dock"), System.Windows.Forms.DockStyle)
        Me.pnlCondition.Enabled = CType(resources.GetObject("pnlCondition.Enabled"), Boolean)
        Me.pnlCondition.Font = CType(resources.GetObject("pnlCondition.Font"), System.Drawing.Font)
        Me.pnlCondition.ImeMode = CType(resources.GetObject("pnlCondition.ImeMode"), System.Windows.Forms.ImeMode)
        Me.pnlCondition.Location = CType(resources.GetObject("pnlCondition.Location"), System.Drawing.Point)
        Me.pnlCondition.Name = "pnlCondition"
        Me.pnlCondition.RightToLeft = CType(resources.GetObject("pnlCondition.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.pnlCondition.Size = CType(resources.GetObject("pnlCondition.Size"), System.Drawing.Size)
        Me.pnlCondition.TabIndex = CType(resources.GetObject("pnlCondition.TabIndex"), Integer)
        Me.pnlCondition.Text = resources.GetString("pnlCondition.Text")
        Me.pnlCondition.Visible = CType(resources.GetObject("pnlCondition.Visible"), Boolean)
        '
        'grpBase
        '
        Me.grpBase.AccessibleDescription = CType(resources.GetObject("grpBase.AccessibleDescription"), String)
        Me.grpBase.AccessibleName = CType(resources.GetObject("grpBase.AccessibleName"), String)
        Me.grpBase.Anchor = CType(resources.GetObject("grpBase.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.grpBase.BackgroundImage = CType(resources.GetObject("grpBase.BackgroundImage"), System.Drawing.Image)
        Me.grpBase.Controls.AddRange(New System.Windows.Forms.Control() {Me.rdbType, Me.rdbDate})
        Me.grpBase.Dock = CType(resources.GetObject("grpBase.Dock"), System.Windows.Forms.DockStyle)
        Me.grpBase.Enabled = CType(resources.GetObject("grpBase.Enabled"), Boolean)
        Me.grpBase.Font = CType(resources.GetObject("grpBase.Font"), System.Drawing.Font)
        Me.grpBase.ImeMode = CType(resources.GetObject("grpBase.ImeMode"), System.Windows.Forms.ImeMode)
        Me.grpBase.Location = CType(resources.GetObject("grpBase.Location"), System.Drawing.Point)
        Me.grpBase.Name = "grpBase"
        Me.grpBase.RightToLeft = CType(resources.GetObject("grpBase.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.grpBase.Size = CType(resources.GetObject("grpBase.Size"), System.Drawing.Size)
        Me.grpBase.TabIndex = CType(resources.GetObject("grpBase.TabIndex"), Integer)
        Me.grpBase.TabStop = False
        Me.grpBase.Text = resources.GetString("grpBase.Text")
        Me.grpBase.Visible = CType(resources.GetObject("grpBase.Visible"), Boolean)
        '
        'rdbType
        '
        Me.rdbType.AccessibleDescription = CType(resources.GetObject("rdbType.AccessibleDescription"), String)
        Me.rdbType.AccessibleName = CType(resources.GetObject("rdbType.AccessibleName"), String)
        Me.rdbType.Anchor = CType(resources.GetObject("rdbType.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.rdbType.Appearance = CType(resources.GetObject("rdbType.Appearance"), System.Windows.Forms.Appearance)
        Me.rdbType.BackgroundImage = CType(resources.GetObject("rdbType.BackgroundImage"), System.Drawing.Image)
        Me.rdbType.CheckAlign = CType(resources.GetObject("rdbType.CheckAlign"), System.Drawing.ContentAlignment)
        Me.rdbType.Checked = True
        Me.rdbType.Dock = CType(resources.GetObject("rdbType.Dock"), System.Windows.Forms.DockStyle)
        Me.rdbType.Enabled = CType(resources.GetObject("rdbType.Enabled"), Boolean)
        Me.rdbType.FlatStyle = CType(resources.GetObject("rdbType.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.rdbType.Font = CType(resources.GetObject("rdbType.Font"), System.Drawing.Font)
        Me.rdbType.Image = CType(resources.GetObject("rdbType.Image"), System.Drawing.Image)
        Me.rdbType.ImageAlign = CType(resources.GetObject("rdbType.ImageAlign"), System.Drawing.ContentAlignment)
        Me.rdbType.ImageIndex = CType(resources.GetObject("rdbType.ImageIndex"), Integer)
        Me.rdbType.ImeMode = CType(resources.GetObject("rdbType.ImeMode"), System.Windows.Forms.ImeMode)
        Me.rdbType.Location = CType(resources.GetObject("rdbType.Location"), System.Drawing.Point)
        Me.rdbType.Name = "rdbType"
        Me.rdbType.RightToLeft = CType(resources.GetObject("rdbType.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.rdbType.Size = CType(resources.GetObject("rdbType.Size"), System.Drawing.Size)
        Me.rdbType.TabIndex = CType(resources.GetObject("rdbType.TabIndex"), Integer)
        Me.rdbType.TabStop = True
        Me.rdbType.Text = resources.GetString("rdbType.Text")
        Me.rdbType.TextAlign = CType(resources.GetObject("rdbType.TextAlign"), System.Drawing.ContentAlignment)
        Me.rdbType.Visible = CType(resources.GetObject("rdbType.Visible"), Boolean)
        '
        'rdbDate
        '
        Me.rdbDate.AccessibleDescription = CType(resources.GetObject("rdbDate.AccessibleDescription"), String)
        Me.rdbDate.AccessibleName = CType(resources.GetObject("rdbDate.AccessibleName"), String)
        Me.rdbDate.Anchor = CType(resources.GetObject("rdbDate.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.rdbDate.Appearance = CType(resources.GetObject("rdbDate.Appearance"), System.Windows.Forms.Appearance)
        Me.rdbDate.BackgroundImage = CType(resources.GetObject("rdbDate.BackgroundImage"), System.Drawing.Image)
        Me.rdbDate.CheckAlign = CType(resources.GetObject("rdbDate.CheckAlign"), System.Drawing.ContentAlignment)
        Me.rdbDate.Dock = CType(resources.GetObject("rdbDate.Dock"), System.Windows.Forms.DockStyle)
        Me.rdbDate.Enabled = CType(resources.GetObject("rdbDate.Enabled"), Boolean)
        Me.rdbDate.FlatStyle = CType(resources.GetObject("rdbDate.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.rdbDate.Font = CType(resources.GetObject("rdbDate.Font"), System.Drawing.Font)
        Me.rdbDate.Image = CType(resources.GetObject("rdbDate.Image"), System.Drawing.Image)
        Me.rdbDate.ImageAlign = CType(resources.GetObject("rdbDate.ImageAlign"), System.Drawing.ContentAlignment)
        Me.rdbDate.ImageIndex = CType(resources.GetObject("rdbDate.ImageIndex"), Integer)
        Me.rdbDate.ImeMode = CType(resources.GetObject("rdbDate.ImeMode"), System.Windows.Forms.ImeMode)
        Me.rdbDate.Location = CType(resources.GetObject("rdbDate.Location"), System.Drawing.Point)
        Me.rdbDate.Name = "rdbDate"
        Me.rdbDate.RightToLeft = CType(resources.GetObject("rdbDate.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.rdbDate.Size = CType(resources.GetObject("rdbDate.Size"), System.Drawing.Size)
        Me.rdbDate.TabIndex = CType(resources.GetObject("rdbDate.TabIndex"), Integer)
        Me.rdbDate.Text = resources.GetString("rdbDate.Text")
        Me.rdbDate.TextAlign = CType(resources.GetObject("rdbDate.TextAlign"), System.Drawing.ContentAlignment)
        Me.rdbDate.Visible = CType(resources.GetObject("rdbDate.Visible"), Boolean)
        '
        'chkSerialNo
        '
        Me.chkSerialNo.AccessibleDescription = CType(resources.GetObject("chkSerialNo.AccessibleDescription"), String)
        Me.chkSerialNo.AccessibleName = CType(resources.GetObject("chkSerialNo.AccessibleName"), String)
        Me.chkSerialNo.Anchor = CType(resources.GetObject("chkSerialNo.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.chkSerialNo.Appearance = CType(resources.GetObject("chkSerialNo.Appearance"), System.Windows.Forms.Appearance)
        Me.chkSerialNo.BackgroundImage = CType(resources.GetObject("chkSerialNo.BackgroundImage"), System.Drawing.Image)
        Me.chkSerialNo.CheckAlign = CType(resources.GetObject("chkSerialNo.CheckAlign"), System.Drawing.ContentAlignment)
        Me.chkSerialNo.Checked = True
        Me.chkSerialNo.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSerialNo.Dock = CType(resources.GetObject("chkSerialNo.Dock"), System.Windows.Forms.DockStyle)
        Me.chkSerialNo.Enabled = CType(resources.GetObject("chkSerialNo.Enabled"), Boolean)
        Me.chkSerialNo.FlatStyle = CType(resources.GetObject("chkSerialNo.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.chkSerialNo.Font = CType(resources.GetObject("chkSerialNo.Font"), System.Drawing.Font)
        Me.chkSerialNo.Image = CType(resources.GetObject("chkSerialNo.Image"), System.Drawing.Image)
        Me.chkSerialNo.ImageAlign = CType(resources.GetObject("chkSerialNo.ImageAlign"), System.Drawing.ContentAlignment)
        Me.chkSerialNo.ImageIndex = CType(resources.GetObject("chkSerialNo.ImageIndex"), Integer)
        Me.chkSerialNo.ImeMode = CType(resources.GetObject("chkSerialNo.ImeMode"), System.Windows.Forms.ImeMode)
        Me.chkSerialNo.Location = CType(resources.GetObject("chkSerialNo.Location"), System.Drawing.Point)
        Me.chkSerialNo.Name = "chkSerialNo"
        Me.chkSerialNo.RightToLeft = CType(resources.GetObject("chkSerialNo.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.chkSerialNo.Size = CType(resources.GetObject("chkSerialNo.Size"), System.Drawing.Size)
        Me.chkSerialNo.TabIndex = CType(resources.GetObject("chkSerialNo.TabIndex"), Integer)
        Me.chkSerialNo.Text = resources.GetString("chkSerialNo.Text")
        Me.chkSerialNo.TextAlign = CType(resources.GetObject("chkSerialNo.TextAlign"), System.Drawing.ContentAlignment)
        Me.chkSerialNo.Visible = CType(resources.GetObject("chkSerialNo.Visible"), Boolean)
        '
        'chkStationID
        '
        Me.chkStationID.AccessibleDescription = CType(resources.GetObject("chkStationID.AccessibleDescription"), String)
        Me.chkStationID.AccessibleName = CType(resources.GetObject("chkStationID.AccessibleName"), String)
        Me.chkStationID.Anchor = CType(resources.GetObject("chkStationID.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.chkStationID.Appearance = CType(resources.GetObject("chkStationID.Appearance"), System.Windows.Forms.Appearance)
        Me.chkStationID.BackgroundImage = CType(resources.GetObject("chkStationID.BackgroundImage"), System.Drawing.Image)
        Me.chkStationID.CheckAlign = CType(resources.GetObject("chkStationID.CheckAlign"), System.Drawing.ContentAlignment)
        Me.chkStationID.Dock = CType(resources.GetObject("chkStationID.Dock"), System.Windows.Forms.DockStyle)
        Me.chkStationID.Enabled = CType(resources.GetObject("chkStationID.Enabled"), Boolean)
        Me.chkStationID.FlatStyle = CType(resources.GetObject("chkStationID.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.chkStationID.Font = CType(resources.GetObject("chkStationID.Font"), System.Drawing.Font)
        Me.chkStationID.Image = CType(resources.GetObject("chkStationID.Image"), System.Drawing.Image)
        Me.chkStationID.ImageAlign = CType(resources.GetObject("chkStationID.ImageAlign"), System.Drawing.ContentAlignment)
        Me.chkStationID.ImageIndex = CType(resources.GetObject("chkStationID.ImageIndex"), Integer)
        Me.chkStationID.ImeMode = CType(resources.GetObject("chkStationID.ImeMode"), System.Windows.Forms.ImeMode)
        Me.chkStationID.Location = CType(resources.GetObject("chkStationID.Location"), System.Drawing.Point)
        Me.chkStationID.Name = "chkStationID"
        Me.chkStationID.RightToLeft = CType(resources.GetObject("chkStationID.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.chkStationID.Size = CType(resources.GetObject("chkStationID.Size"), System.Drawing.Size)
        Me.chkStationID.TabIndex = CType(resources.GetObject("chkStationID.TabIndex"), Integer)
        Me.chkStationID.Text = resources.GetString("chkStationID.Text")
        Me.chkStationID.TextAlign = CType(resources.GetObject("chkStationID.TextAlign"), System.Drawing.ContentAlignment)
        Me.chkStationID.Visible = CType(resources.GetObject("chkStationID.Visible"), Boolean)
        '
        'chkUserID
        '
        Me.chkUserID.AccessibleDescription = CType(resources.GetObject("chkUserID.AccessibleDescription"), String)
        Me.chkUserID.AccessibleName = CType(resources.GetObject("chkUserID.AccessibleName"), String)
        Me.chkUserID.Anchor = CType(resources.GetObject("chkUserID.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.chkUserID.Appearance = CType(resources.GetObject("chkUserID.Appearance"), System.Windows.Forms.Appearance)
        Me.chkUserID.BackgroundImage = CType(resources.GetObject("chkUserID.BackgroundImage"), System.Drawing.Image)
        Me.chkUserID.CheckAlign = CType(resources.GetObject("chkUserID.CheckAlign"), System.Drawing.ContentAlignment)
        Me.chkUserID.Dock = CType(resources.GetObject("chkUserID.Dock"), System.Windows.Forms.DockStyle)
        Me.chkUserID.Enabled = CType(resources.GetObject("chkUserID.Enabled"), Boolean)
        Me.chkUserID.FlatStyle = CType(resources.GetObject("chkUserID.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.chkUserID.Font = CType(resources.GetObject("chkUserID.Font"), System.Drawing.Font)
        Me.chkUserID.Image = CType(resources.GetObject("chkUserID.Image"), System.Drawing.Image)
        Me.chkUserID.ImageAlign = CType(resources.GetObject("chkUserID.ImageAlign"), System.Drawing.ContentAlignment)
        Me.chkUserID.ImageIndex = CType(resources.GetObject("chkUserID.ImageIndex"), Integer)
        Me.chkUserID.ImeMode = CType(resources.GetObject("chkUserID.ImeMode"), System.Windows.Forms.ImeMode)
        Me.chkUserID.Location = CType(resources.GetObject("chkUserID.Location"), System.Drawing.Point)
        Me.chkUserID.Name = "chkUserID"
        Me.chkUserID.RightToLeft = CType(resources.GetObject("chkUserID.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.chkUserID.Size = CType(resources.GetObject("chkUserID.Size"), System.Drawing.Size)
        Me.chkUserID.TabIndex = CType(resources.GetObject("chkUserID.TabIndex"), Integer)
        Me.chkUserID.Text = resources.GetString("chkUserID.Text")
        Me.chkUserID.TextAlign = CType(resources.GetObject("chkUserID.TextAlign"), System.Drawing.ContentAlignment)
        Me.chkUserID.Visible = CType(resources.GetObject("chkUserID.Visible"), Boolean)
        '
        'pnlLeft
        '
        Me.pnlLeft.AccessibleDescription = CType(resources.GetObject("pnlLeft.AccessibleDescription"), String)
        Me.pnlLeft.AccessibleName = CType(resources.GetObject("pnlLeft.AccessibleName"), String)
        Me.pnlLeft.Anchor = CType(resources.GetObject("pnlLeft.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.pnlLeft.AutoScroll = CType(resources.GetObject("pnlLeft.AutoScroll"), Boolean)
        Me.pnlLeft.AutoScrollMargin = CType(resources.GetObject("pnlLeft.AutoScrollMargin"), System.Drawing.Size)
        Me.pnlLeft.AutoScrollMinSize = CType(resources.GetObject("pnlLeft.AutoScrollMinSize"), System.Drawing.Size)
        Me.pnlLeft.BackgroundImage = CType(resources.GetObject("pnlLeft.BackgroundImage"), System.Drawing.Image)
        Me.pnlLeft.Controls.AddRange(New System.Windows.Forms.Control() {Me.tvwHistory, Me.pnlCondition})
        Me.pnlLeft.Dock = CType(resources.GetObject("pnlLeft.Dock"), System.Windows.Forms.DockStyle)
        Me.pnlLeft.Enabled = CType(resources.GetObject("pnlLeft.Enabled"), Boolean)
        Me.pnlLeft.Font = CType(resources.GetObject("pnlLeft.Font"), System.Drawing.Font)
        Me.pnlLeft.ImeMode = CType(resources.GetObject("pnlLeft.ImeMode"), System.Windows.Forms.ImeMode)
        Me.pnlLeft.Location = CType(resources.GetObject("pnlLeft.Location"), System.Drawing.Point)
        Me.pnlLeft.Name = "pnlLeft"
        Me.pnlLeft.RightToLeft = CType(resources.GetObject("pnlLeft.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.pnlLeft.Size = CType(resources.GetObject("pnlLeft.Size"), System.Drawing.Size)
        Me.pnlLeft.TabIndex = CType(resources.GetObject("pnlLeft.TabIndex"), Integer)
        Me.pnlLeft.Text = resources.GetString("pnlLeft.Text")
        Me.pnlLeft.Visible = CType(resources.GetObject("pnlLeft.Visible"), Boolean)
        '
        'pnlRight
        '
        Me.pnlRight.AccessibleDescription = CType(resources.GetObject("pnlRight.AccessibleDescription"), String)
        Me.pnlRight.AccessibleName = CType(resources.GetObject("pnlRight.AccessibleName"), String)
        Me.pnlRight.Anchor = CType(resources.GetObject("pnlRight.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.pnlRight.AutoScroll = CType(resources.GetObject("pnlRight.AutoScroll"), Boolean)
        Me.pnlRight.AutoScrollMargin = CType(resources.GetObject("pnlRight.AutoScrollMargin"), System.Drawing.Size)
        Me.pnlRight.AutoScrollMinSize = CType(resources.GetObject("pnlRight.AutoScrollMinSize"), System.Drawing.Size)
        Me.pnlRight.BackgroundImage = CType(resources.GetObject("pnlRight.BackgroundImage"), System.Drawing.Image)
        Me.pnlRight.Controls.AddRange(New System.Windows.Forms.Control() {Me.lvwHistory, Me.splListDetail, Me.pnlDetail, Me.lvwPrint, Me.lvwPrintTest})
        Me.pnlRight.Dock = CType(resources.GetObject("pnlRight.Dock"), System.Windows.Forms.DockStyle)
        Me.pnlRight.Enabled = CType(resources.GetObject("pnlRight.Enabled"), Boolean)
        Me.pnlRight.Font = CType(resources.GetObject("pnlRight.Font"), System.Drawing.Font)
        Me.pnlRight.ImeMode = CType(resources.GetObject("pnlRight.ImeMode"), System.Windows.Forms.ImeMode)
        Me.pnlRight.Location = CType(resources.GetObject("pnlRight.Location"), System.Drawing.Point)
        Me.pnlRight.Name = "pnlRight"
        Me.pnlRight.RightToLeft = CType(resources.GetObject("pnlRight.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.pnlRight.Size = CType(resources.GetObject("pnlRight.Size"), System.Drawing.Size)
        Me.pnlRight.TabIndex = CType(resources.GetObject("pnlRight.TabIndex"), Integer)
        Me.pnlRight.Text = resources.GetString("pnlRight.Text")
        Me.pnlRight.Visible = CType(resources.GetObject("pnlRight.Visible"), Boolean)
        '
        'splListDetail
        '
        Me.splListDetail.AccessibleDescription = CType(resources.GetObject("splListDetail.AccessibleDescription"), String)
        Me.splListDetail.AccessibleName = CType(resources.GetObject("splListDetail.AccessibleName"), String)
        Me.splListDetail.Anchor = CType(resources.GetObject("splListDetail.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.splListDetail.BackgroundImage = CType(resources.GetObject("splListDetail.BackgroundImage"), System.Drawing.Image)
        Me.splListDetail.Dock = CType(resources.GetObject("splListDetail.Dock"), System.Windows.Forms.DockStyle)
        Me.splListDetail.Enabled = CType(resources.GetObject("splListDetail.Enabled"), Boolean)
        Me.splListDetail.Font = CType(resources.GetObject("splListDetail.Font"), System.Drawing.Font)
        Me.splListDetail.ImeMode = CType(resources.GetObject("splListDetail.ImeMode"), System.Windows.Forms.ImeMode)
        Me.splListDetail.Location = CType(resources.GetObject("splListDetail.Location"), System.Drawing.Point)
        Me.splListDetail.MinExtra = CType(resources.GetObject("splListDetail.MinExtra"), Integer)
        Me.splListDetail.MinSize = CType(resources.GetObject("splListDetail.MinSize"), Integer)
        Me.splListDetail.Name = "splListDetail"
        Me.splListDetail.RightToLeft = CType(resources.GetObject("splListDetail.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.splListDetail.Size = CType(resources.GetObject("splListDetail.Size"), System.Drawing.Size)
        Me.splListDetail.TabIndex = CType(resources.GetObject("splListDetail.TabIndex"), Integer)
        Me.splListDetail.TabStop = False
        Me.splListDetail.Visible = CType(resources.GetObject("splListDetail.Visible"), Boolean)
        '
        'pnlDetail
        '
        Me.pnlDetail.AccessibleDescription = CType(resources.GetObject("pnlDetail.AccessibleDescription"), String)
        Me.pnlDetail.AccessibleName = CType(resources.GetObject("pnlDetail.AccessibleName"), String)
        Me.pnlDetail.Anchor = CType(resources.GetObject("pnlDetail.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.pnlDetail.AutoScroll = CType(resources.GetObject("pnlDetail.AutoScroll"), Boolean)
        Me.pnlDetail.AutoScrollMargin = CType(resources.GetObject("pnlDetail.AutoScrollMargin"), System.Drawing.Size)
        Me.pnlDetail.AutoScrollMinSize = CType(resources.GetObject("pnlDetail.AutoScrollMinSize"), System.Drawing.Size)
        Me.pnlDetail.BackgroundImage = CType(resources.GetObject("pnlDetail.BackgroundImage"), System.Drawing.Image)
        Me.pnlDetail.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlDetail.Controls.AddRange(New System.Windows.Forms.Control() {Me.lhdHeader})
        Me.pnlDetail.Dock = CType(resources.GetObject("pnlDetail.Dock"), System.Windows.Forms.DockStyle)
        Me.pnlDetail.Enabled = CType(resources.GetObject("pnlDetail.Enabled"), Boolean)
        Me.pnlDetail.Font = CType(resources.GetObject("pnlDetail.Font"), System.Drawing.Font)
        Me.pnlDetail.ImeMode = CType(resources.GetObject("pnlDetail.ImeMode"), System.Windows.Forms.ImeMode)
        Me.pnlDetail.Location = CType(resources.GetObject("pnlDetail.Location"), System.Drawing.Point)
        Me.pnlDetail.Name = "pnlDetail"
        Me.pnlDetail.RightToLeft = CType(resources.GetObject("pnlDetail.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.pnlDetail.Size = CType(resources.GetObject("pnlDetail.Size"), System.Drawing.Size)
        Me.pnlDetail.TabIndex = CType(resources.GetObject("pnlDetail.TabIndex"), Integer)
        Me.pnlDetail.Text = resources.GetString("pnlDetail.Text")
        Me.pnlDetail.Visible = CType(resources.GetObject("pnlDetail.Visible"), Boolean)
        '
        'lhdHeader
        '
        Me.lhdHeader.AccessibleDescription = CType(resources.GetObject("lhdHeader.AccessibleDescription"), String)
        Me.lhdHeader.AccessibleName = CType(resources.GetObject("lhdHeader.AccessibleName"), String)
        Me.lhdHeader.Anchor = CType(resources.GetObject("lhdHeader.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lhdHeader.AutoScroll = CType(resources.GetObject("lhdHeader.AutoScroll"), Boolean)
        Me.lhdHeader.AutoScrollMargin = CType(resources.GetObject("lhdHeader.AutoScrollMargin"), System.Drawing.Size)
        Me.lhdHeader.AutoScrollMinSize = CType(resources.GetObject("lhdHeader.AutoScrollMinSize"), System.Drawing.Size)
        Me.lhdHeader.BackgroundImage = CType(resources.GetObject("lhdHeader.BackgroundImage"), System.Drawing.Image)
        Me.lhdHeader.Dock = CType(resources.GetObject("lhdHeader.Dock"), System.Windows.Forms.DockStyle)
        Me.lhdHeader.Enabled = CType(resources.GetObject("lhdHeader.Enabled"), Boolean)
        Me.lhdHeader.Font = CType(resources.GetObject("lhdHeader.Font"), System.Drawing.Font)
        Me.lhdHeader.ImeMode = CType(resources.GetObject("lhdHeader.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lhdHeader.LEL = True
        Me.lhdHeader.Location = CType(resources.GetObject("lhdHeader.Location"), System.Drawing.Point)
        Me.lhdHeader.LogType = 0
        Me.lhdHeader.Name = "lhdHeader"
        Me.lhdHeader.RightToLeft = CType(resources.GetObject("lhdHeader.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lhdHeader.Size = CType(resources.GetObject("lhdHeader.Size"), System.Drawing.Size)
        Me.lhdHeader.TabIndex = CType(resources.GetObject("lhdHeader.TabIndex"), Integer)
        Me.lhdHeader.Visible = CType(resources.GetObject("lhdHeader.Visible"), Boolean)
        '
        'lvwPrint
        '
        Me.lvwPrint.AccessibleDescription = CType(resources.GetObject("lvwPrint.AccessibleDescription"), String)
        Me.lvwPrint.AccessibleName = CType(resources.GetObject("lvwPrint.AccessibleName"), String)
        Me.lvwPrint.Alignment = CType(resources.GetObject("lvwPrint.Alignment"), System.Windows.Forms.ListViewAlignment)
        Me.lvwPrint.Anchor = CType(resources.GetObject("lvwPrint.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lvwPrint.BackgroundImage = CType(resources.GetObject("lvwPrint.BackgroundImage"), System.Drawing.Image)
        Me.lvwPrint.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chdSerialNo, Me.chdStationID, Me.chdUserID, Me.chdModel, Me.chdDate, Me.chdJudge, Me.chdBefore1, Me.chdAfter1, Me.chdBefore2, Me.chdAfter2, Me.chdBefore3, Me.chdAfter3, Me.chdBefore4, Me.chdAfter4, Me.chdBefore5, Me.chdAfter5})
        Me.lvwPrint.Dock = CType(resources.GetObject("lvwPrint.Dock"), System.Windows.Forms.DockStyle)
        Me.lvwPrint.Enabled = CType(resources.GetObject("lvwPrint.Enabled"), Boolean)
        Me.lvwPrint.Font = CType(resources.GetObject("lvwPrint.Font"), System.Drawing.Font)
        Me.lvwPrint.ImeMode = CType(resources.GetObject("lvwPrint.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lvwPrint.LabelWrap = CType(resources.GetObject("lvwPrint.LabelWrap"), Boolean)
        Me.lvwPrint.Location = CType(resources.GetObject("lvwPrint.Location"), System.Drawing.Point)
        Me.lvwPrint.Name = "lvwPrint"
        Me.lvwPrint.RightToLeft = CType(resources.GetObject("lvwPrint.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lvwPrint.Size = CType(resources.GetObject("lvwPrint.Size"), System.Drawing.Size)
        Me.lvwPrint.TabIndex = CType(resources.GetObject("lvwPrint.TabIndex"), Integer)
        Me.lvwPrint.Text = resources.GetString("lvwPrint.Text")
        Me.lvwPrint.View = System.Windows.Forms.View.Details
        Me.lvwPrint.Visible = CType(resources.GetObject("lvwPrint.Visible"), Boolean)
        '
        'chdSerialNo
        '
        Me.chdSerialNo.Text = resources.GetString("chdSerialNo.Text")
        Me.chdSerialNo.TextAlign = CType(resources.GetObject("chdSerialNo.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.chdSerialNo.Width = CType(resources.GetObject("chdSerialNo.Width"), Integer)
        '
        'chdStationID
        '
        Me.chdStationID.Text = resources.GetString("chdStationID.Text")
        Me.chdStationID.TextAlign = CType(resources.GetObject("chdStationID.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.chdStationID.Width = CType(resources.GetObject("chdStationID.Width"), Integer)
        '
        'chdUserID
        '
        Me.chdUserID.Text = resources.GetString("chdUserID.Text")
        Me.chdUserID.TextAlign = CType(resources.GetObject("chdUserID.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.chdUserID.Width = CType(resources.GetObject("chdUserID.Width"), Integer)
        '
        'chdModel
        '
        Me.chdModel.Text = resources.GetString("chdModel.Text")
        Me.chdModel.TextAlign = CType(resources.GetObject("chdModel.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.chdModel.Width = CType(resources.GetObject("chdModel.Width"), Integer)
        '
        'chdDate
        '
        Me.chdDate.Text = resources.GetString("chdDate.Text")
        Me.chdDate.TextAlign = CType(resources.GetObject("chdDate.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.chdDate.Width = CType(resources.GetObject("chdDate.Width"), Integer)
        '
        'chdJudge
        '
        Me.chdJudge.Text = resources.GetString("chdJudge.Text")
        Me.chdJudge.TextAlign = CType(resources.GetObject("chdJudge.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.chdJudge.Width = CType(resources.GetObject("chdJudge.Width"), Integer)
        '
        'chdBefore1
        '
        Me.chdBefore1.Text = resources.GetString("chdBefore1.Text")
        Me.chdBefore1.TextAlign = CType(resources.GetObject("chdBefore1.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.chdBefore1.Width = CType(resources.GetObject("chdBefore1.Width"), Integer)
        '
        'chdAfter1
        '
        Me.chdAfter1.Text = resources.GetString("chdAfter1.Text")
        Me.chdAfter1.TextAlign = CType(resources.GetObject("chdAfter1.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.chdAfter1.Width = CType(resources.GetObject("chdAfter1.Width"), Integer)
        '
        'chdBefore2
        '
        Me.chdBefore2.Text = resources.GetString("chdBefore2.Text")
        Me.chdBefore2.TextAlign = CType(resources.GetObject("chdBefore2.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.chdBefore2.Width = CType(resources.GetObject("chdBefore2.Width"), Integer)
        '
        'chdAfter2
        '
        Me.chdAfter2.Text = resources.GetString("chdAfter2.Text")
        Me.chdAfter2.TextAlign = CType(resources.GetObject("chdAfter2.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.chdAfter2.Width = CType(resources.GetObject("chdAfter2.Width"), Integer)
        '
        'chdBefore3
        '
        Me.chdBefore3.Text = resources.GetString("chdBefore3.Text")
        Me.chdBefore3.TextAlign = CType(resources.GetObject("chdBefore3.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.chdBefore3.Width = CType(resources.GetObject("chdBefore3.Width"), Integer)
        '
        'chdAfter3
        '
        Me.chdAfter3.Text = resources.GetString("chdAfter3.Text")
        Me.chdAfter3.TextAlign = CType(resources.GetObject("chdAfter3.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.chdAfter3.Width = CType(resources.GetObject("chdAfter3.Width"), Integer)
        '
        'chdBefore4
        '
        Me.chdBefore4.Text = resources.GetString("chdBefore4.Text")
        Me.chdBefore4.TextAlign = CType(resources.GetObject("chdBefore4.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.chdBefore4.Width = CType(resources.GetObject("chdBefore4.Width"), Integer)
        '
        'chdAfter4
        '
        Me.chdAfter4.Text = resources.GetString("chdAfter4.Text")
        Me.chdAfter4.TextAlign = CType(resources.GetObject("chdAfter4.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.chdAfter4.Width = CType(resources.GetObject("chdAfter4.Width"), Integer)
        '
        'chdBefore5
        '
        Me.chdBefore5.Text = resources.GetString("chdBefore5.Text")
        Me.chdBefore5.TextAlign = CType(resources.GetObject("chdBefore5.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.chdBefore5.Width = CType(resources.GetObject("chdBefore5.Width"), Integer)
        '
        'chdAfter5
        '
        Me.chdAfter5.Text = resources.GetString("chdAfter5.Text")
        Me.chdAfter5.TextAlign = CType(resources.GetObject("chdAfter5.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.chdAfter5.Width = CType(resources.GetObject("chdAfter5.Width"), Integer)
        '
        'lvwPrintTest
        '
        Me.lvwPrintTest.AccessibleDescription = CType(resources.GetObject("lvwPrintTest.AccessibleDescription"), String)
        Me.lvwPrintTest.AccessibleName = CType(resources.GetObject("lvwPrintTest.AccessibleName"), String)
        Me.lvwPrintTest.Alignment = CType(resources.GetObject("lvwPrintTest.Alignment"), System.Windows.Forms.ListViewAlignment)
        Me.lvwPrintTest.Anchor = CType(resources.GetObject("lvwPrintTest.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lvwPrintTest.BackgroundImage = CType(resources.GetObject("lvwPrintTest.BackgroundImage"), System.Drawing.Image)
        Me.lvwPrintTest.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chdSno, Me.chdStn, Me.chdUser, Me.chdMdl, Me.chdDt, Me.chdJdg, Me.chdCon1, Me.chdRst1, Me.chdCon2, Me.chdRst2, Me.chdCon3, Me.chdRst3, Me.chdCon4, Me.chdRst4, Me.chdCon5, Me.chdRst5})
        Me.lvwPrintTest.Dock = CType(resources.GetObject("lvwPrintTest.Dock"), System.Windows.Forms.DockStyle)
        Me.lvwPrintTest.Enabled = CType(resources.GetObject("lvwPrintTest.Enabled"), Boolean)
        Me.lvwPrintTest.Font = CType(resources.GetObject("lvwPrintTest.Font"), System.Drawing.Font)
        Me.lvwPrintTest.ImeMode = CType(resources.GetObject("lvwPrintTest.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lvwPrintTest.LabelWrap = CType(resources.GetObject("lvwPrintTest.LabelWrap"), Boolean)
        Me.lvwPrintTest.Location = CType(resources.GetObject("lvwPrintTest.Location"), System.Drawing.Point)
        Me.lvwPrintTest.Name = "lvwPrintTest"
        Me.lvwPrintTest.RightToLeft = CType(resources.GetObject("lvwPrintTest.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lvwPrintTest.Size = CType(resources.GetObject("lvwPrintTest.Size"), System.Drawing.Size)
        Me.lvwPrintTest.TabIndex = CType(resources.GetObject("lvwPrintTest.TabIndex"), Integer)
        Me.lvwPrintTest.Text = resources.GetString("lvwPrintTest.Text")
        Me.lvwPrintTest.View = System.Windows.Forms.View.Details
        Me.lvwPrintTest.Visible = CType(resources.GetObject("lvwPrintTest.Visible"), Boolean)
        '
        'chdSno
        '
        Me.chdSno.Text = resources.GetString("chdSno.Text")
        Me.chdSno.TextAlign = CType(resources.GetObject("chdSno.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.chdSno.Width = CType(resources.GetObject("chdSno.Width"), Integer)
        '
        'chdStn
        '
        Me.chdStn.Text = resources.GetString("chdStn.Text")
        Me.chdStn.TextAlign = CType(resources.GetObject("chdStn.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.chdStn.Width = CType(resources.GetObject("chdStn.Width"), Integer)
        '
        'chdUser
        '
        Me.chdUser.Text = resources.GetString("chdUser.Text")
        Me.chdUser.TextAlign = CType(resources.GetObject("chdUser.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.chdUser.Width = CType(resources.GetObject("chdUser.Width"), Integer)
        '
        'chdMdl
        '
        Me.chdMdl.Text = resources.GetString("chdMdl.Text")
        Me.chdMdl.TextAlign = CType(resources.GetObject("chdMdl.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.chdMdl.Width = CType(resources.GetObject("chdMdl.Width"), Integer)
        '
        'chdDt
        '
        Me.chdDt.Text = resources.GetString("chdDt.Text")
        Me.chdDt.TextAlign = CType(resources.GetObject("chdDt.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.chdDt.Width = CType(resources.GetObject("chdDt.Width"), Integer)
        '
        'chdJdg
        '
        Me.chdJdg.Text = resources.GetString("chdJdg.Text")
        Me.chdJdg.TextAlign = CType(resources.GetObject("chdJdg.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.chdJdg.Width = CType(resources.GetObject("chdJdg.Width"), Integer)
        '
        'chdCon1
        '
        Me.chdCon1.Text = resources.GetString("chdCon1.Text")
        Me.chdCon1.TextAlign = CType(resources.GetObject("chdCon1.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.chdCon1.Width = CType(resources.GetObject("chdCon1.Width"), Integer)
        '
        'chdRst1
        '
        Me.chdRst1.Text = resources.GetString("chdRst1.Text")
        Me.chdRst1.TextAlign = CType(resources.GetObject("chdRst1.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.chdRst1.Width = CType(resources.GetObject("chdRst1.Width"), Integer)
        '
        'chdCon2
        '
        Me.chdCon2.Text = resources.GetString("chdCon2.Text")
        Me.chdCon2.TextAlign = CType(resources.GetObject("chdCon2.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.chdCon2.Width = CType(resources.GetObject("chdCon2.Width"), Integer)
        '
        'chdRst2
        '
        Me.chdRst2.Text = resources.GetString("chdRst2.Text")
        Me.chdRst2.TextAlign = CType(resources.GetObject("chdRst2.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.chdRst2.Width = CType(resources.GetObject("chdRst2.Width"), Integer)
        '
        'chdCon3
        '
        Me.chdCon3.Text = resources.GetString("chdCon3.Text")
        Me.chdCon3.TextAlign = CType(resources.GetObject("chdCon3.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.chdCon3.Width = CType(resources.GetObject("chdCon3.Width"), Integer)
        '
        'chdRst3
        '
        Me.chdRst3.Text = resources.GetString("chdRst3.Text")
        Me.chdRst3.TextAlign = CType(resources.GetObject("chdRst3.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.chdRst3.Width = CType(resources.GetObject("chdRst3.Width"), Integer)
        '
        'chdCon4
        '
        Me.chdCon4.Text = resources.GetString("chdCon4.Text")
        Me.chdCon4.TextAlign = CType(resources.GetObject("chdCon4.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.chdCon4.Width = CType(resources.GetObject("chdCon4.Width"), Integer)
        '
        'chdRst4
        '
        Me.chdRst4.Text = resources.GetString("chdRst4.Text")
        Me.chdRst4.TextAlign = CType(resources.GetObject("chdRst4.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.chdRst4.Width = CType(resources.GetObject("chdRst4.Width"), Integer)
        '
        'chdCon5
        '
        Me.chdCon5.Text = resources.GetString("chdCon5.Text")
        Me.chdCon5.TextAlign = CType(resources.GetObject("chdCon5.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.chdCon5.Width = CType(resources.GetObject("chdCon5.Width"), Integer)
        '
        'chdRst5
        '
        Me.chdRst5.Text = resources.GetString("chdRst5.Text")
        Me.chdRst5.TextAlign = CType(resources.GetObject("chdRst5.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.chdRst5.Width = CType(resources.GetObject("chdRst5.Width"), Integer)
        '
        'pnlBase
        '
        Me.pnlBase.AccessibleDescription = CType(resources.GetObject("pnlBase.AccessibleDescription"), String)
        Me.pnlBase.AccessibleName = CType(resources.GetObject("pnlBase.AccessibleName"), String)
        Me.pnlBase.Anchor = CType(resources.GetObject("pnlBase.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.pnlBase.AutoScroll = CType(resources.GetObject("pnlBase.AutoScroll"), Boolean)
        Me.pnlBase.AutoScrollMargin = CType(resources.GetObject("pnlBase.AutoScrollMargin"), System.Drawing.Size)
        Me.pnlBase.AutoScrollMinSize = CType(resources.GetObject("pnlBase.AutoScrollMinSize"), System.Drawing.Size)
        Me.pnlBase.BackgroundImage = CType(resources.GetObject("pnlBase.BackgroundImage"), System.Drawing.Image)
        Me.pnlBase.Controls.AddRange(New System.Windows.Forms.Control() {Me.pnlRight, Me.splLeftRight, Me.pnlLeft})
        Me.pnlBase.Dock = CType(resources.GetObject("pnlBase.Dock"), System.Windows.Forms.DockStyle)
        Me.pnlBase.Enabled = CType(resources.GetObject("pnlBase.Enabled"), Boolean)
        Me.pnlBase.Font = CType(resources.GetObject("pnlBase.Font"), System.Drawing.Font)
        Me.pnlBase.ImeMode = CType(resources.GetObject("pnlBase.ImeMode"), System.Windows.Forms.ImeMode)
        Me.pnlBase.Location = CType(resources.GetObject("pnlBase.Location"), System.Drawing.Point)
        Me.pnlBase.Name = "pnlBase"
        Me.pnlBase.RightToLeft = CType(resources.GetObject("pnlBase.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.pnlBase.Size = CType(resources.GetObject("pnlBase.Size"), System.Drawing.Size)
        Me.pnlBase.TabIndex = CType(resources.GetObject("pnlBase.TabIndex"), Integer)
        Me.pnlBase.Text = resources.GetString("pnlBase.Text")
        Me.pnlBase.Visible = CType(resources.GetObject("pnlBase.Visible"), Boolean)
        '
        'splLeftRight
        '
        Me.splLeftRight.AccessibleDescription = CType(resources.GetObject("splLeftRight.AccessibleDescription"), String)
        Me.splLeftRight.AccessibleName = CType(resources.GetObject("splLeftRight.AccessibleName"), String)
        Me.splLeftRight.Anchor = CType(resources.GetObject("splLeftRight.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.splLeftRight.BackgroundImage = CType(resources.GetObject("splLeftRight.BackgroundImage"), System.Drawing.Image)
        Me.splLeftRight.Dock = CType(resources.GetObject("splLeftRight.Dock"), System.Windows.Forms.DockStyle)
        Me.splLeftRight.Enabled = CType(resources.GetObject("splLeftRight.Enabled"), Boolean)
        Me.splLeftRight.Font = CType(resources.GetObject("splLeftRight.Font"), System.Drawing.Font)
        Me.splLeftRight.ImeMode = CType(resources.GetObject("splLeftRight.ImeMode"), System.Windows.Forms.ImeMode)
        Me.splLeftRight.Location = CType(resources.GetObject("splLeftRight.Location"), System.Drawing.Point)
        Me.splLeftRight.MinExtra = CType(resources.GetObject("splLeftRight.MinExtra"), Integer)
        Me.splLeftRight.MinSize = CType(resources.GetObject("splLeftRight.MinSize"), Integer)
        Me.splLeftRight.Name = "splLeftRight"
        Me.splLeftRight.RightToLeft = CType(resources.GetObject("splLeftRight.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.splLeftRight.Size = CType(resources.GetObject("splLeftRight.Size"), System.Drawing.Size)
        Me.splLeftRight.TabIndex = CType(resources.GetObject("splLeftRight.TabIndex"), Integer)
        Me.splLeftRight.TabStop = False
        Me.splLeftRight.Visible = CType(resources.GetObject("splLeftRight.Visible"), Boolean)
        '
        'btnClose
        '
        Me.btnClose.AccessibleDescription = CType(resources.GetObject("btnClose.AccessibleDescription"), String)
        Me.btnClose.AccessibleName = CType(resources.GetObject("btnClose.AccessibleName"), String)
        Me.btnClose.Anchor = CType(resources.GetObject("btnClose.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.btnClose.BackgroundImage = CType(resources.GetObject("btnClose.BackgroundImage"), System.Drawing.Image)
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
        'btnSave
        '
        Me.btnSave.AccessibleDescription = CType(resources.GetObject("btnSave.AccessibleDescription"), String)
        Me.btnSave.AccessibleName = CType(resources.GetObject("btnSave.AccessibleName"), String)
        Me.btnSave.Anchor = CType(resources.GetObject("btnSave.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.btnSave.BackgroundImage = CType(resources.GetObject("btnSave.BackgroundImage"), System.Drawing.Image)
        Me.btnSave.Dock = CType(resources.GetObject("btnSave.Dock"), System.Windows.Forms.DockStyle)
        Me.btnSave.Enabled = CType(resources.GetObject("btnSave.Enabled"), Boolean)
        Me.btnSave.FlatStyle = CType(resources.GetObject("btnSave.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.btnSave.Font = CType(resources.GetObject("btnSave.Font"), System.Drawing.Font)
        Me.btnSave.Image = CType(resources.GetObject("btnSave.Image"), System.Drawing.Image)
        Me.btnSave.ImageAlign = CType(resources.GetObject("btnSave.ImageAlign"), System.Drawing.ContentAlignment)
        Me.btnSave.ImageIndex = CType(resources.GetObject("btnSave.ImageIndex"), Integer)
        Me.btnSave.ImeMode = CType(resources.GetObject("btnSave.ImeMode"), System.Windows.Forms.ImeMode)
        Me.btnSave.Location = CType(resources.GetObject("btnSave.Location"), System.Drawing.Point)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.RightToLeft = CType(resources.GetObject("btnSave.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.btnSave.Size = CType(resources.GetObject("btnSave.Size"), System.Drawing.Size)
        Me.btnSave.TabIndex = CType(resources.GetObject("btnSave.TabIndex"), Integer)
        Me.btnSave.Text = resources.GetString("btnSave.Text")
        Me.btnSave.TextAlign = CType(resources.GetObject("btnSave.TextAlign"), System.Drawing.ContentAlignment)
        Me.btnSave.Visible = CType(resources.GetObject("btnSave.Visible"), Boolean)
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
        Me.btnPrint.Image = CType(resources.GetObject("btnPrint.Image"), System.Drawing.Image)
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
        'btnClipBoard
        '
        Me.btnClipBoard.AccessibleDescription = CType(resources.GetObject("btnClipBoard.AccessibleDescription"), String)
        Me.btnClipBoard.AccessibleName = CType(resources.GetObject("btnClipBoard.AccessibleName"), String)
        Me.btnClipBoard.Anchor = CType(resources.GetObject("btnClipBoard.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.btnClipBoard.BackgroundImage = CType(resources.GetObject("btnClipBoard.BackgroundImage"), System.Drawing.Image)
        Me.btnClipBoard.Dock = CType(resources.GetObject("btnClipBoard.Dock"), System.Windows.Forms.DockStyle)
        Me.btnClipBoard.Enabled = CType(resources.GetObject("btnClipBoard.Enabled"), Boolean)
        Me.btnClipBoard.FlatStyle = CType(resources.GetObject("btnClipBoard.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.btnClipBoard.Font = CType(resources.GetObject("btnClipBoard.Font"), System.Drawing.Font)
        Me.btnClipBoard.Image = CType(resources.GetObject("btnClipBoard.Image"), System.Drawing.Image)
        Me.btnClipBoard.ImageAlign = CType(resources.GetObject("btnClipBoard.ImageAlign"), System.Drawing.ContentAlignment)
        Me.btnClipBoard.ImageIndex = CType(resources.GetObject("btnClipBoard.ImageIndex"), Integer)
        Me.btnClipBoard.ImeMode = CType(resources.GetObject("btnClipBoard.ImeMode"), System.Windows.Forms.ImeMode)
        Me.btnClipBoard.Location = CType(resources.GetObject("btnClipBoard.Location"), System.Drawing.Point)
        Me.btnClipBoard.Name = "btnClipBoard"
        Me.btnClipBoard.RightToLeft = CType(resources.GetObject("btnClipBoard.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.btnClipBoard.Size = CType(resources.GetObject("btnClipBoard.Size"), System.Drawing.Size)
        Me.btnClipBoard.TabIndex = CType(resources.GetObject("btnClipBoard.TabIndex"), Integer)
        Me.btnClipBoard.Text = resources.GetString("btnClipBoard.Text")
        Me.btnClipBoard.TextAlign = CType(resources.GetObject("btnClipBoard.TextAlign"), System.Drawing.ContentAlignment)
        Me.btnClipBoard.Visible = CType(resources.GetObject("btnClipBoard.Visible"), Boolean)
        '
        'pnlButton
        '
        Me.pnlButton.AccessibleDescription = CType(resources.GetObject("pnlButton.AccessibleDescription"), String)
        Me.pnlButton.AccessibleName = CType(resources.GetObject("pnlButton.AccessibleName"), String)
        Me.pnlButton.Anchor = CType(resources.GetObject("pnlButton.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.pnlButton.AutoScroll = CType(resources.GetObject("pnlButton.AutoScroll"), Boolean)
        Me.pnlButton.AutoScrollMargin = CType(resources.GetObject("pnlButton.AutoScrollMargin"), System.Drawing.Size)
        Me.pnlButton.AutoScrollMinSize = CType(resources.GetObject("pnlButton.AutoScrollMinSize"), System.Drawing.Size)
        Me.pnlButton.BackgroundImage = CType(resources.GetObject("pnlButton.BackgroundImage"), System.Drawing.Image)
        Me.pnlButton.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnSave, Me.btnClipBoard, Me.btnPrint})
        Me.pnlButton.Dock = CType(resources.GetObject("pnlButton.Dock"), System.Windows.Forms.DockStyle)
        Me.pnlButton.Enabled = CType(resources.GetObject("pnlButton.Enabled"), Boolean)
        Me.pnlButton.Font = CType(resources.GetObject("pnlButton.Font"), System.Drawing.Font)
        Me.pnlButton.ImeMode = CType(resources.GetObject("pnlButton.ImeMode"), System.Windows.Forms.ImeMode)
        Me.pnlButton.Location = CType(resources.GetObject("pnlButton.Location"), System.Drawing.Point)
        Me.pnlButton.Name = "pnlButton"
        Me.pnlButton.RightToLeft = CType(resources.GetObject("pnlButton.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.pnlButton.Size = CType(resources.GetObject("pnlButton.Size"), System.Drawing.Size)
        Me.pnlButton.TabIndex = CType(resources.GetObject("pnlButton.TabIndex"), Integer)
        Me.pnlButton.Text = resources.GetString("pnlButton.Text")
        Me.pnlButton.Visible = CType(resources.GetObject("pnlButton.Visible"), Boolean)
        '
        'btnReport
        '
        Me.btnReport.AccessibleDescription = CType(resources.GetObject("btnReport.AccessibleDescription"), String)
        Me.btnReport.AccessibleName = CType(resources.GetObject("btnReport.AccessibleName"), String)
        Me.btnReport.Anchor = CType(resources.GetObject("btnReport.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.btnReport.BackgroundImage = CType(resources.GetObject("btnReport.BackgroundImage"), System.Drawing.Image)
        Me.btnReport.Dock = CType(resources.GetObject("btnReport.Dock"), System.Windows.Forms.DockStyle)
        Me.btnReport.Enabled = CType(resources.GetObject("btnReport.Enabled"), Boolean)
        Me.btnReport.FlatStyle = CType(resources.GetObject("btnReport.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.btnReport.Font = CType(resources.GetObject("btnReport.Font"), System.Drawing.Font)
        Me.btnReport.Image = CType(resources.GetObject("btnReport.Image"), System.Drawing.Image)
        Me.btnReport.ImageAlign = CType(resources.GetObject("btnReport.ImageAlign"), System.Drawing.ContentAlignment)
        Me.btnReport.ImageIndex = CType(resources.GetObject("btnReport.ImageIndex"), Integer)
        Me.btnReport.ImeMode = CType(resources.GetObject("btnReport.ImeMode"), System.Windows.Forms.ImeMode)
        Me.btnReport.Location = CType(resources.GetObject("btnReport.Location"), System.Drawing.Point)
        Me.btnReport.Name = "btnReport"
        Me.btnReport.RightToLeft = CType(resources.GetObject("btnReport.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.btnReport.Size = CType(resources.GetObject("btnReport.Size"), System.Drawing.Size)
        Me.btnReport.TabIndex = CType(resources.GetObject("btnReport.TabIndex"), Integer)
        Me.btnReport.Text = resources.GetString("btnReport.Text")
        Me.btnReport.TextAlign = CType(resources.GetObject("btnReport.TextAlign"), System.Drawing.ContentAlignment)
        Me.btnReport.Visible = CType(resources.GetObject("btnReport.Visible"), Boolean)
        '
        'frmLog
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
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.pnlButton, Me.btnClose, Me.pnlBase, Me.btnReport})
        Me.Dock = CType(resources.GetObject("$this.Dock"), System.Windows.Forms.DockStyle)
        Me.Enabled = CType(resources.GetObject("$this.Enabled"), Boolean)
        Me.Font = CType(resources.GetObject("$this.Font"), System.Drawing.Font)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.ImeMode = CType(resources.GetObject("$this.ImeMode"), System.Windows.Forms.ImeMode)
        ' F5 is handled by the form (frmHistory_KeyDown) while its controls have the focus.
        Me.KeyPreview = True
        Me.Location = CType(resources.GetObject("$this.Location"), System.Drawing.Point)
        Me.MaximumSize = CType(resources.GetObject("$this.MaximumSize"), System.Drawing.Size)
        Me.MinimumSize = CType(resources.GetObject("$this.MinimumSize"), System.Drawing.Size)
        Me.Name = "frmLog"
        Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = CType(resources.GetObject("$this.StartPosition"), System.Windows.Forms.FormStartPosition)
        Me.Text = resources.GetString("$this.Text")
        Me.Visible = CType(resources.GetObject("$this.Visible"), Boolean)
        Me.pnlCondition.ResumeLayout(False)
        Me.grpBase.ResumeLayout(False)
        Me.pnlLeft.ResumeLayout(False)
        Me.pnlRight.ResumeLayout(False)
        Me.pnlDetail.ResumeLayout(False)
        Me.pnlBase.ResumeLayout(False)
        Me.pnlButton.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
