Partial Public Class frmTrend
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmTrend))
		Me.pnlHC = New System.Windows.Forms.Panel
		Me.rdoVOL = New System.Windows.Forms.RadioButton
		Me.rdoLEL = New System.Windows.Forms.RadioButton
		Me.btnHeader = New System.Windows.Forms.Button
		Me.pnlOutput = New System.Windows.Forms.Panel
		Me.rdoGraph = New System.Windows.Forms.RadioButton
		Me.rdoList = New System.Windows.Forms.RadioButton
		Me.btnSave = New System.Windows.Forms.Button
		Me.btnPrint = New System.Windows.Forms.Button
		Me.btnClipBoard = New System.Windows.Forms.Button
		Me.btnDownUp = New System.Windows.Forms.Button
		Me.btnRightLeft = New System.Windows.Forms.Button
		Me.btnUpDown = New System.Windows.Forms.Button
		Me.btnLeftRight = New System.Windows.Forms.Button
		Me.chkOnlyEvent = New System.Windows.Forms.CheckBox
		Me.btnClose = New System.Windows.Forms.Button
		Me.chkData1 = New System.Windows.Forms.CheckBox
		Me.btnRestore = New System.Windows.Forms.Button
		Me.chkData2 = New System.Windows.Forms.CheckBox
		Me.chkData3 = New System.Windows.Forms.CheckBox
		Me.chkData0 = New System.Windows.Forms.CheckBox
		Me.pnlListAndGraph = New System.Windows.Forms.Panel
		Me.pnlGraph = New System.Windows.Forms.Panel
		Me.btnPrevious = New System.Windows.Forms.Button
		Me.picLogGraph = New System.Windows.Forms.PictureBox
		Me.hsbLogGraph = New System.Windows.Forms.HScrollBar
		Me.vsbLogGraph = New System.Windows.Forms.VScrollBar
		Me.chkEvent = New System.Windows.Forms.CheckBox
		Me.splGraph = New System.Windows.Forms.Splitter
		Me.pnlList = New System.Windows.Forms.Panel
		Me.lvwLogList = New System.Windows.Forms.ListView
		Me.ttpLog = New System.Windows.Forms.ToolTip(Me.components)
		Me.pnlBase = New System.Windows.Forms.Panel
		Me.splHeader = New System.Windows.Forms.Splitter
		Me.pnlHeader = New System.Windows.Forms.Panel
		Me.lhdHeader = New CalibrationStation.LogHeader
		Me.pnlHC.SuspendLayout()
		Me.pnlOutput.SuspendLayout()
		Me.pnlListAndGraph.SuspendLayout()
		Me.pnlGraph.SuspendLayout()
		Me.pnlList.SuspendLayout()
		Me.pnlBase.SuspendLayout()
		Me.pnlHeader.SuspendLayout()
		Me.SuspendLayout()
		'
		'pnlHC
		'
		Me.pnlHC.AccessibleDescription = CType(resources.GetObject("pnlHC.AccessibleDescription"), String)
		Me.pnlHC.AccessibleName = CType(resources.GetObject("pnlHC.AccessibleName"), String)
		Me.pnlHC.Anchor = CType(resources.GetObject("pnlHC.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.pnlHC.AutoScroll = CType(resources.GetObject("pnlHC.AutoScroll"), Boolean)
		Me.pnlHC.AutoScrollMargin = CType(resources.GetObject("pnlHC.AutoScrollMargin"), System.Drawing.Size)
		Me.pnlHC.AutoScrollMinSize = CType(resources.GetObject("pnlHC.AutoScrollMinSize"), System.Drawing.Size)
		Me.pnlHC.BackgroundImage = CType(resources.GetObject("pnlHC.BackgroundImage"), System.Drawing.Image)
		Me.pnlHC.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.pnlHC.Controls.AddRange(New System.Windows.Forms.Control() {Me.rdoVOL, Me.rdoLEL})
		Me.pnlHC.Dock = CType(resources.GetObject("pnlHC.Dock"), System.Windows.Forms.DockStyle)
		Me.pnlHC.Enabled = CType(resources.GetObject("pnlHC.Enabled"), Boolean)
		Me.pnlHC.Font = CType(resources.GetObject("pnlHC.Font"), System.Drawing.Font)
		Me.pnlHC.ImeMode = CType(resources.GetObject("pnlHC.ImeMode"), System.Windows.Forms.ImeMode)
		Me.pnlHC.Location = CType(resources.GetObject("pnlHC.Location"), System.Drawing.Point)
		Me.pnlHC.Name = "pnlHC"
		Me.pnlHC.RightToLeft = CType(resources.GetObject("pnlHC.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.pnlHC.Size = CType(resources.GetObject("pnlHC.Size"), System.Drawing.Size)
		Me.pnlHC.TabIndex = CType(resources.GetObject("pnlHC.TabIndex"), Integer)
		Me.pnlHC.Text = resources.GetString("pnlHC.Text")
		Me.ttpLog.SetToolTip(Me.pnlHC, resources.GetString("pnlHC.ToolTip"))
		Me.pnlHC.Visible = CType(resources.GetObject("pnlHC.Visible"), Boolean)
		'
		'rdoVOL
		'
		Me.rdoVOL.AccessibleDescription = CType(resources.GetObject("rdoVOL.AccessibleDescription"), String)
		Me.rdoVOL.AccessibleName = CType(resources.GetObject("rdoVOL.AccessibleName"), String)
		Me.rdoVOL.Anchor = CType(resources.GetObject("rdoVOL.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.rdoVOL.Appearance = CType(resources.GetObject("rdoVOL.Appearance"), System.Windows.Forms.Appearance)
		Me.rdoVOL.BackgroundImage = CType(resources.GetObject("rdoVOL.BackgroundImage"), System.Drawing.Image)
		Me.rdoVOL.CheckAlign = CType(resources.GetObject("rdoVOL.CheckAlign"), System.Drawing.ContentAlignment)
		Me.rdoVOL.Dock = CType(resources.GetObject("rdoVOL.Dock"), System.Windows.Forms.DockStyle)
		Me.rdoVOL.Enabled = CType(resources.GetObject("rdoVOL.Enabled"), Boolean)
		Me.rdoVOL.FlatStyle = CType(resources.GetObject("rdoVOL.FlatStyle"), System.Windows.Forms.FlatStyle)
		Me.rdoVOL.Font = CType(resources.GetObject("rdoVOL.Font"), System.Drawing.Font)
		Me.rdoVOL.Image = CType(resources.GetObject("rdoVOL.Image"), System.Drawing.Image)
		Me.rdoVOL.ImageAlign = CType(resources.GetObject("rdoVOL.ImageAlign"), System.Drawing.ContentAlignment)
		Me.rdoVOL.ImageIndex = CType(resources.GetObject("rdoVOL.ImageIndex"), Integer)
		Me.rdoVOL.ImeMode = CType(resources.GetObject("rdoVOL.ImeMode"), System.Windows.Forms.ImeMode)
		Me.rdoVOL.Location = CType(resources.GetObject("rdoVOL.Location"), System.Drawing.Point)
		Me.rdoVOL.Name = "rdoVOL"
		Me.rdoVOL.RightToLeft = CType(resources.GetObject("rdoVOL.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.rdoVOL.Size = CType(resources.GetObject("rdoVOL.Size"), System.Drawing.Size)
		Me.rdoVOL.TabIndex = CType(resources.GetObject("rdoVOL.TabIndex"), Integer)
		Me.rdoVOL.Text = resources.GetString("rdoVOL.Text")
		Me.rdoVOL.TextAlign = CType(resources.GetObject("rdoVOL.TextAlign"), System.Drawing.ContentAlignment)
		Me.ttpLog.SetToolTip(Me.rdoVOL, resources.GetString("rdoVOL.ToolTip"))
		Me.rdoVOL.Visible = CType(resources.GetObject("rdoVOL.Visible"), Boolean)
		'
		'rdoLEL
		'
		Me.rdoLEL.AccessibleDescription = CType(resources.GetObject("rdoLEL.AccessibleDescription"), String)
		Me.rdoLEL.AccessibleName = CType(resources.GetObject("rdoLEL.AccessibleName"), String)
		Me.rdoLEL.Anchor = CType(resources.GetObject("rdoLEL.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.rdoLEL.Appearance = CType(resources.GetObject("rdoLEL.Appearance"), System.Windows.Forms.Appearance)
		Me.rdoLEL.BackgroundImage = CType(resources.GetObject("rdoLEL.BackgroundImage"), System.Drawing.Image)
		Me.rdoLEL.CheckAlign = CType(resources.GetObject("rdoLEL.CheckAlign"), System.Drawing.ContentAlignment)
		Me.rdoLEL.Checked = True
		Me.rdoLEL.Dock = CType(resources.GetObject("rdoLEL.Dock"), System.Windows.Forms.DockStyle)
		Me.rdoLEL.Enabled = CType(resources.GetObject("rdoLEL.Enabled"), Boolean)
		Me.rdoLEL.FlatStyle = CType(resources.GetObject("rdoLEL.FlatStyle"), System.Windows.Forms.FlatStyle)
		Me.rdoLEL.Font = CType(resources.GetObject("rdoLEL.Font"), System.Drawing.Font)
		Me.rdoLEL.Image = CType(resources.GetObject("rdoLEL.Image"), System.Drawing.Image)
		Me.rdoLEL.ImageAlign = CType(resources.GetObject("rdoLEL.ImageAlign"), System.Drawing.ContentAlignment)
		Me.rdoLEL.ImageIndex = CType(resources.GetObject("rdoLEL.ImageIndex"), Integer)
		Me.rdoLEL.ImeMode = CType(resources.GetObject("rdoLEL.ImeMode"), System.Windows.Forms.ImeMode)
		Me.rdoLEL.Location = CType(resources.GetObject("rdoLEL.Location"), System.Drawing.Point)
		Me.rdoLEL.Name = "rdoLEL"
		Me.rdoLEL.RightToLeft = CType(resources.GetObject("rdoLEL.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.rdoLEL.Size = CType(resources.GetObject("rdoLEL.Size"), System.Drawing.Size)
		Me.rdoLEL.TabIndex = CType(resources.GetObject("rdoLEL.TabIndex"), Integer)
		Me.rdoLEL.TabStop = True
		Me.rdoLEL.Text = resources.GetString("rdoLEL.Text")
		Me.rdoLEL.TextAlign = CType(resources.GetObject("rdoLEL.TextAlign"), System.Drawing.ContentAlignment)
		Me.ttpLog.SetToolTip(Me.rdoLEL, resources.GetString("rdoLEL.ToolTip"))
		Me.rdoLEL.Visible = CType(resources.GetObject("rdoLEL.Visible"), Boolean)
		'
		'btnHeader
		'
		Me.btnHeader.AccessibleDescription = CType(resources.GetObject("btnHeader.AccessibleDescription"), String)
		Me.btnHeader.AccessibleName = CType(resources.GetObject("btnHeader.AccessibleName"), String)
		Me.btnHeader.Anchor = CType(resources.GetObject("btnHeader.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.btnHeader.BackgroundImage = CType(resources.GetObject("btnHeader.BackgroundImage"), System.Drawing.Image)
		Me.btnHeader.Dock = CType(resources.GetObject("btnHeader.Dock"), System.Windows.Forms.DockStyle)
		Me.btnHeader.Enabled = CType(resources.GetObject("btnHeader.Enabled"), Boolean)
		Me.btnHeader.FlatStyle = CType(resources.GetObject("btnHeader.FlatStyle"), System.Windows.Forms.FlatStyle)
		Me.btnHeader.Font = CType(resources.GetObject("btnHeader.Font"), System.Drawing.Font)
		Me.btnHeader.Image = CType(resources.GetObject("btnHeader.Image"), System.Drawing.Image)
		Me.btnHeader.ImageAlign = CType(resources.GetObject("btnHeader.ImageAlign"), System.Drawing.ContentAlignment)
		Me.btnHeader.ImageIndex = CType(resources.GetObject("btnHeader.ImageIndex"), Integer)
		Me.btnHeader.ImeMode = CType(resources.GetObject("btnHeader.ImeMode"), System.Windows.Forms.ImeMode)
		Me.btnHeader.Location = CType(resources.GetObject("btnHeader.Location"), System.Drawing.Point)
		Me.btnHeader.Name = "btnHeader"
		Me.btnHeader.RightToLeft = CType(resources.GetObject("btnHeader.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.btnHeader.Size = CType(resources.GetObject("btnHeader.Size"), System.Drawing.Size)
		Me.btnHeader.TabIndex = CType(resources.GetObject("btnHeader.TabIndex"), Integer)
		Me.btnHeader.Text = resources.GetString("btnHeader.Text")
		Me.btnHeader.TextAlign = CType(resources.GetObject("btnHeader.TextAlign"), System.Drawing.ContentAlignment)
		Me.ttpLog.SetToolTip(Me.btnHeader, resources.GetString("btnHeader.ToolTip"))
		Me.btnHeader.Visible = CType(resources.GetObject("btnHeader.Visible"), Boolean)
		'
		'pnlOutput
		'
		Me.pnlOutput.AccessibleDescription = CType(resources.GetObject("pnlOutput.AccessibleDescription"), String)
		Me.pnlOutput.AccessibleName = CType(resources.GetObject("pnlOutput.AccessibleName"), String)
		Me.pnlOutput.Anchor = CType(resources.GetObject("pnlOutput.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.pnlOutput.AutoScroll = CType(resources.GetObject("pnlOutput.AutoScroll"), Boolean)
		Me.pnlOutput.AutoScrollMargin = CType(resources.GetObject("pnlOutput.AutoScrollMargin"), System.Drawing.Size)
		Me.pnlOutput.AutoScrollMinSize = CType(resources.GetObject("pnlOutput.AutoScrollMinSize"), System.Drawing.Size)
		Me.pnlOutput.BackgroundImage = CType(resources.GetObject("pnlOutput.BackgroundImage"), System.Drawing.Image)
		Me.pnlOutput.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.pnlOutput.Controls.AddRange(New System.Windows.Forms.Control() {Me.rdoGraph, Me.rdoList, Me.btnSave, Me.btnPrint, Me.btnClipBoard})
		Me.pnlOutput.Dock = CType(resources.GetObject("pnlOutput.Dock"), System.Windows.Forms.DockStyle)
		Me.pnlOutput.Enabled = CType(resources.GetObject("pnlOutput.Enabled"), Boolean)
		Me.pnlOutput.Font = CType(resources.GetObject("pnlOutput.Font"), System.Drawing.Font)
		Me.pnlOutput.ImeMode = CType(resources.GetObject("pnlOutput.ImeMode"), System.Windows.Forms.ImeMode)
		Me.pnlOutput.Location = CType(resources.GetObject("pnlOutput.Location"), System.Drawing.Point)
		Me.pnlOutput.Name = "pnlOutput"
		Me.pnlOutput.RightToLeft = CType(resources.GetObject("pnlOutput.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.pnlOutput.Size = CType(resources.GetObject("pnlOutput.Size"), System.Drawing.Size)
		Me.pnlOutput.TabIndex = CType(resources.GetObject("pnlOutput.TabIndex"), Integer)
		Me.pnlOutput.Text = resources.GetString("pnlOutput.Text")
		Me.ttpLog.SetToolTip(Me.pnlOutput, resources.GetString("pnlOutput.ToolTip"))
		Me.pnlOutput.Visible = CType(resources.GetObject("pnlOutput.Visible"), Boolean)
		'
		'rdoGraph
		'
		Me.rdoGraph.AccessibleDescription = CType(resources.GetObject("rdoGraph.AccessibleDescription"), String)
		Me.rdoGraph.AccessibleName = CType(resources.GetObject("rdoGraph.AccessibleName"), String)
		Me.rdoGraph.Anchor = CType(resources.GetObject("rdoGraph.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.rdoGraph.Appearance = CType(resources.GetObject("rdoGraph.Appearance"), System.Windows.Forms.Appearance)
		Me.rdoGraph.BackgroundImage = CType(resources.GetObject("rdoGraph.BackgroundImage"), System.Drawing.Image)
		Me.rdoGraph.CheckAlign = CType(resources.GetObject("rdoGraph.CheckAlign"), System.Drawing.ContentAlignment)
		Me.rdoGraph.Dock = CType(resources.GetObject("rdoGraph.Dock"), System.Windows.Forms.DockStyle)
		Me.rdoGraph.Enabled = CType(resources.GetObject("rdoGraph.Enabled"), Boolean)
		Me.rdoGraph.FlatStyle = CType(resources.GetObject("rdoGraph.FlatStyle"), System.Windows.Forms.FlatStyle)
		Me.rdoGraph.Font = CType(resources.GetObject("rdoGraph.Font"), System.Drawing.Font)
		Me.rdoGraph.Image = CType(resources.GetObject("rdoGraph.Image"), System.Drawing.Image)
		Me.rdoGraph.ImageAlign = CType(resources.GetObject("rdoGraph.ImageAlign"), System.Drawing.ContentAlignment)
		Me.rdoGraph.ImageIndex = CType(resources.GetObject("rdoGraph.ImageIndex"), Integer)
		Me.rdoGraph.ImeMode = CType(resources.GetObject("rdoGraph.ImeMode"), System.Windows.Forms.ImeMode)
		Me.rdoGraph.Location = CType(resources.GetObject("rdoGraph.Location"), System.Drawing.Point)
		Me.rdoGraph.Name = "rdoGraph"
		Me.rdoGraph.RightToLeft = CType(resources.GetObject("rdoGraph.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.rdoGraph.Size = CType(resources.GetObject("rdoGraph.Size"), System.Drawing.Size)
		Me.rdoGraph.TabIndex = CType(resources.GetObject("rdoGraph.TabIndex"), Integer)
		Me.rdoGraph.Text = resources.GetString("rdoGraph.Text")
		Me.rdoGraph.TextAlign = CType(resources.GetObject("rdoGraph.TextAlign"), System.Drawing.ContentAlignment)
		Me.ttpLog.SetToolTip(Me.rdoGraph, resources.GetString("rdoGraph.ToolTip"))
		Me.rdoGraph.Visible = CType(resources.GetObject("rdoGraph.Visible"), Boolean)
		'
		'rdoList
		'
		Me.rdoList.AccessibleDescription = CType(resources.GetObject("rdoList.AccessibleDescription"), String)
		Me.rdoList.AccessibleName = CType(resources.GetObject("rdoList.AccessibleName"), String)
		Me.rdoList.Anchor = CType(resources.GetObject("rdoList.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.rdoList.Appearance = CType(resources.GetObject("rdoList.Appearance"), System.Windows.Forms.Appearance)
		Me.rdoList.BackgroundImage = CType(resources.GetObject("rdoList.BackgroundImage"), System.Drawing.Image)
		Me.rdoList.CheckAlign = CType(resources.GetObject("rdoList.CheckAlign"), System.Drawing.ContentAlignment)
		Me.rdoList.Checked = True
		Me.rdoList.Dock = CType(resources.GetObject("rdoList.Dock"), System.Windows.Forms.DockStyle)
		Me.rdoList.Enabled = CType(resources.GetObject("rdoList.Enabled"), Boolean)
		Me.rdoList.FlatStyle = CType(resources.GetObject("rdoList.FlatStyle"), System.Windows.Forms.FlatStyle)
		Me.rdoList.Font = CType(resources.GetObject("rdoList.Font"), System.Drawing.Font)
		Me.rdoList.Image = CType(resources.GetObject("rdoList.Image"), System.Drawing.Image)
		Me.rdoList.ImageAlign = CType(resources.GetObject("rdoList.ImageAlign"), System.Drawing.ContentAlignment)
		Me.rdoList.ImageIndex = CType(resources.GetObject("rdoList.ImageIndex"), Integer)
		Me.rdoList.ImeMode = CType(resources.GetObject("rdoList.ImeMode"), System.Windows.Forms.ImeMode)
		Me.rdoList.Location = CType(resources.GetObject("rdoList.Location"), System.Drawing.Point)
		Me.rdoList.Name = "rdoList"
		Me.rdoList.RightToLeft = CType(resources.GetObject("rdoList.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.rdoList.Size = CType(resources.GetObject("rdoList.Size"), System.Drawing.Size)
		Me.rdoList.TabIndex = CType(resources.GetObject("rdoList.TabIndex"), Integer)
		Me.rdoList.TabStop = True
		Me.rdoList.Text = resources.GetString("rdoList.Text")
		Me.rdoList.TextAlign = CType(resources.GetObject("rdoList.TextAlign"), System.Drawing.ContentAlignment)
		Me.ttpLog.SetToolTip(Me.rdoList, resources.GetString("rdoList.ToolTip"))
		Me.rdoList.Visible = CType(resources.GetObject("rdoList.Visible"), Boolean)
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
		Me.ttpLog.SetToolTip(Me.btnSave, resources.GetString("btnSave.ToolTip"))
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
		Me.ttpLog.SetToolTip(Me.btnPrint, resources.GetString("btnPrint.ToolTip"))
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
		Me.ttpLog.SetToolTip(Me.btnClipBoard, resources.GetString("btnClipBoard.ToolTip"))
		Me.btnClipBoard.Visible = CType(resources.GetObject("btnClipBoard.Visible"), Boolean)
		'
		'btnDownUp
		'
		Me.btnDownUp.AccessibleDescription = CType(resources.GetObject("btnDownUp.AccessibleDescription"), String)
		Me.btnDownUp.AccessibleName = CType(resources.GetObject("btnDownUp.AccessibleName"), String)
		Me.btnDownUp.Anchor = CType(resources.GetObject("btnDownUp.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.btnDownUp.BackgroundImage = CType(resources.GetObject("btnDownUp.BackgroundImage"), System.Drawing.Image)
		Me.btnDownUp.Dock = CType(resources.GetObject("btnDownUp.Dock"), System.Windows.Forms.DockStyle)
		Me.btnDownUp.Enabled = CType(resources.GetObject("btnDownUp.Enabled"), Boolean)
		Me.btnDownUp.FlatStyle = CType(resources.GetObject("btnDownUp.FlatStyle"), System.Windows.Forms.FlatStyle)
		Me.btnDownUp.Font = CType(resources.GetObject("btnDownUp.Font"), System.Drawing.Font)
		Me.btnDownUp.Image = CType(resources.GetObject("btnDownUp.Image"), System.Drawing.Image)
		Me.btnDownUp.ImageAlign = CType(resources.GetObject("btnDownUp.ImageAlign"), System.Drawing.ContentAlignment)
		Me.btnDownUp.ImageIndex = CType(resources.GetObject("btnDownUp.ImageIndex"), Integer)
		Me.btnDownUp.ImeMode = CType(resources.GetObject("btnDownUp.ImeMode"), System.Windows.Forms.ImeMode)
		Me.btnDownUp.Location = CType(resources.GetObject("btnDownUp.Location"), System.Drawing.Point)
		Me.btnDownUp.Name = "btnDownUp"
		Me.btnDownUp.RightToLeft = CType(resources.GetObject("btnDownUp.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.btnDownUp.Size = CType(resources.GetObject("btnDownUp.Size"), System.Drawing.Size)
		Me.btnDownUp.TabIndex = CType(resources.GetObject("btnDownUp.TabIndex"), Integer)
		Me.btnDownUp.Text = resources.GetString("btnDownUp.Text")
		Me.btnDownUp.TextAlign = CType(resources.GetObject("btnDownUp.TextAlign"), System.Drawing.ContentAlignment)
		Me.ttpLog.SetToolTip(Me.btnDownUp, resources.GetString("btnDownUp.ToolTip"))
		Me.btnDownUp.Visible = CType(resources.GetObject("btnDownUp.Visible"), Boolean)
		'
		'btnRightLeft
		'
		Me.btnRightLeft.AccessibleDescription = CType(resources.GetObject("btnRightLeft.AccessibleDescription"), String)
		Me.btnRightLeft.AccessibleName = CType(resources.GetObject("btnRightLeft.AccessibleName"), String)
		Me.btnRightLeft.Anchor = CType(resources.GetObject("btnRightLeft.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.btnRightLeft.BackgroundImage = CType(resources.GetObject("btnRightLeft.BackgroundImage"), System.Drawing.Image)
		Me.btnRightLeft.Dock = CType(resources.GetObject("btnRightLeft.Dock"), System.Windows.Forms.DockStyle)
		Me.btnRightLeft.Enabled = CType(resources.GetObject("btnRightLeft.Enabled"), Boolean)
		Me.btnRightLeft.FlatStyle = CType(resources.GetObject("btnRightLeft.FlatStyle"), System.Windows.Forms.FlatStyle)
		Me.btnRightLeft.Font = CType(resources.GetObject("btnRightLeft.Font"), System.Drawing.Font)
		Me.btnRightLeft.Image = CType(resources.GetObject("btnRightLeft.Image"), System.Drawing.Image)
		Me.btnRightLeft.ImageAlign = CType(resources.GetObject("btnRightLeft.ImageAlign"), System.Drawing.ContentAlignment)
		Me.btnRightLeft.ImageIndex = CType(resources.GetObject("btnRightLeft.ImageIndex"), Integer)
		Me.btnRightLeft.ImeMode = CType(resources.GetObject("btnRightLeft.ImeMode"), System.Windows.Forms.ImeMode)
		Me.btnRightLeft.Location = CType(resources.GetObject("btnRightLeft.Location"), System.Drawing.Point)
		Me.btnRightLeft.Name = "btnRightLeft"
		Me.btnRightLeft.RightToLeft = CType(resources.GetObject("btnRightLeft.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.btnRightLeft.Size = CType(resources.GetObject("btnRightLeft.Size"), System.Drawing.Size)
		Me.btnRightLeft.TabIndex = CType(resources.GetObject("btnRightLeft.TabIndex"), Integer)
		Me.btnRightLeft.Text = resources.GetString("btnRightLeft.Text")
		Me.btnRightLeft.TextAlign = CType(resources.GetObject("btnRightLeft.TextAlign"), System.Drawing.ContentAlignment)
		Me.ttpLog.SetToolTip(Me.btnRightLeft, resources.GetString("btnRightLeft.ToolTip"))
		Me.btnRightLeft.Visible = CType(resources.GetObject("btnRightLeft.Visible"), Boolean)
		'
		'btnUpDown
		'
		Me.btnUpDown.AccessibleDescription = CType(resources.GetObject("btnUpDown.AccessibleDescription"), String)
		Me.btnUpDown.AccessibleName = CType(resources.GetObject("btnUpDown.AccessibleName"), String)
		Me.btnUpDown.Anchor = CType(resources.GetObject("btnUpDown.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.btnUpDown.BackgroundImage = CType(resources.GetObject("btnUpDown.BackgroundImage"), System.Drawing.Image)
		Me.btnUpDown.Dock = CType(resources.GetObject("btnUpDown.Dock"), System.Windows.Forms.DockStyle)
		Me.btnUpDown.Enabled = CType(resources.GetObject("btnUpDown.Enabled"), Boolean)
		Me.btnUpDown.FlatStyle = CType(resources.GetObject("btnUpDown.FlatStyle"), System.Windows.Forms.FlatStyle)
		Me.btnUpDown.Font = CType(resources.GetObject("btnUpDown.Font"), System.Drawing.Font)
		Me.btnUpDown.Image = CType(resources.GetObject("btnUpDown.Image"), System.Drawing.Image)
		Me.btnUpDown.ImageAlign = CType(resources.GetObject("btnUpDown.ImageAlign"), System.Drawing.ContentAlignment)
		Me.btnUpDown.ImageIndex = CType(resources.GetObject("btnUpDown.ImageIndex"), Integer)
		Me.btnUpDown.ImeMode = CType(resources.GetObject("btnUpDown.ImeMode"), System.Windows.Forms.ImeMode)
		Me.btnUpDown.Location = CType(resources.GetObject("btnUpDown.Location"), System.Drawing.Point)
		Me.btnUpDown.Name = "btnUpDown"
		Me.btnUpDown.RightToLeft = CType(resources.GetObject("btnUpDown.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.btnUpDown.Size = CType(resources.GetObject("btnUpDown.Size"), System.Drawing.Size)
		Me.btnUpDown.TabIndex = CType(resources.GetObject("btnUpDown.TabIndex"), Integer)
		Me.btnUpDown.Text = resources.GetString("btnUpDown.Text")
		Me.btnUpDown.TextAlign = CType(resources.GetObject("btnUpDown.TextAlign"), System.Drawing.ContentAlignment)
		Me.ttpLog.SetToolTip(Me.btnUpDown, resources.GetString("btnUpDown.ToolTip"))
		Me.btnUpDown.Visible = CType(resources.GetObject("btnUpDown.Visible"), Boolean)
		'
		'btnLeftRight
		'
		Me.btnLeftRight.AccessibleDescription = CType(resources.GetObject("btnLeftRight.AccessibleDescription"), String)
		Me.btnLeftRight.AccessibleName = CType(resources.GetObject("btnLeftRight.AccessibleName"), String)
		Me.btnLeftRight.Anchor = CType(resources.GetObject("btnLeftRight.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.btnLeftRight.BackgroundImage = CType(resources.GetObject("btnLeftRight.BackgroundImage"), System.Drawing.Image)
		Me.btnLeftRight.Dock = CType(resources.GetObject("btnLeftRight.Dock"), System.Windows.Forms.DockStyle)
		Me.btnLeftRight.Enabled = CType(resources.GetObject("btnLeftRight.Enabled"), Boolean)
		Me.btnLeftRight.FlatStyle = CType(resources.GetObject("btnLeftRight.FlatStyle"), System.Windows.Forms.FlatStyle)
		Me.btnLeftRight.Font = CType(resources.GetObject("btnLeftRight.Font"), System.Drawing.Font)
		Me.btnLeftRight.Image = CType(resources.GetObject("btnLeftRight.Image"), System.Drawing.Image)
		Me.btnLeftRight.ImageAlign = CType(resources.GetObject("btnLeftRight.ImageAlign"), System.Drawing.ContentAlignment)
		Me.btnLeftRight.ImageIndex = CType(resources.GetObject("btnLeftRight.ImageIndex"), Integer)
		Me.btnLeftRight.ImeMode = CType(resources.GetObject("btnLeftRight.ImeMode"), System.Windows.Forms.ImeMode)
		Me.btnLeftRight.Location = CType(resources.GetObject("btnLeftRight.Location"), System.Drawing.Point)
		Me.btnLeftRight.Name = "btnLeftRight"
		Me.btnLeftRight.RightToLeft = CType(resources.GetObject("btnLeftRight.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.btnLeftRight.Size = CType(resources.GetObject("btnLeftRight.Size"), System.Drawing.Size)
		Me.btnLeftRight.TabIndex = CType(resources.GetObject("btnLeftRight.TabIndex"), Integer)
		Me.btnLeftRight.Text = resources.GetString("btnLeftRight.Text")
		Me.btnLeftRight.TextAlign = CType(resources.GetObject("btnLeftRight.TextAlign"), System.Drawing.ContentAlignment)
		Me.ttpLog.SetToolTip(Me.btnLeftRight, resources.GetString("btnLeftRight.ToolTip"))
		Me.btnLeftRight.Visible = CType(resources.GetObject("btnLeftRight.Visible"), Boolean)
		'
		'chkOnlyEvent
		'
		Me.chkOnlyEvent.AccessibleDescription = CType(resources.GetObject("chkOnlyEvent.AccessibleDescription"), String)
		Me.chkOnlyEvent.AccessibleName = CType(resources.GetObject("chkOnlyEvent.AccessibleName"), String)
		Me.chkOnlyEvent.Anchor = CType(resources.GetObject("chkOnlyEvent.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.chkOnlyEvent.Appearance = CType(resources.GetObject("chkOnlyEvent.Appearance"), System.Windows.Forms.Appearance)
		Me.chkOnlyEvent.BackgroundImage = CType(resources.GetObject("chkOnlyEvent.BackgroundImage"), System.Drawing.Image)
		Me.chkOnlyEvent.CheckAlign = CType(resources.GetObject("chkOnlyEvent.CheckAlign"), System.Drawing.ContentAlignment)
		Me.chkOnlyEvent.Dock = CType(resources.GetObject("chkOnlyEvent.Dock"), System.Windows.Forms.DockStyle)
		Me.chkOnlyEvent.Enabled = CType(resources.GetObject("chkOnlyEvent.Enabled"), Boolean)
		Me.chkOnlyEvent.FlatStyle = CType(resources.GetObject("chkOnlyEvent.FlatStyle"), System.Windows.Forms.FlatStyle)
		Me.chkOnlyEvent.Font = CType(resources.GetObject("chkOnlyEvent.Font"), System.Drawing.Font)
		Me.chkOnlyEvent.Image = CType(resources.GetObject("chkOnlyEvent.Image"), System.Drawing.Image)
		Me.chkOnlyEvent.ImageAlign = CType(resources.GetObject("chkOnlyEvent.ImageAlign"), System.Drawing.ContentAlignment)
		Me.chkOnlyEvent.ImageIndex = CType(resources.GetObject("chkOnlyEvent.ImageIndex"), Integer)
		Me.chkOnlyEvent.ImeMode = CType(resources.GetObject("chkOnlyEvent.ImeMode"), System.Windows.Forms.ImeMode)
		Me.chkOnlyEvent.Location = CType(resources.GetObject("chkOnlyEvent.Location"), System.Drawing.Point)
		Me.chkOnlyEvent.Name = "chkOnlyEvent"
		Me.chkOnlyEvent.RightToLeft = CType(resources.GetObject("chkOnlyEvent.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.chkOnlyEvent.Size = CType(resources.GetObject("chkOnlyEvent.Size"), System.Drawing.Size)
		Me.chkOnlyEvent.TabIndex = CType(resources.GetObject("chkOnlyEvent.TabIndex"), Integer)
		Me.chkOnlyEvent.Text = resources.GetString("chkOnlyEvent.Text")
		Me.chkOnlyEvent.TextAlign = CType(resources.GetObject("chkOnlyEvent.TextAlign"), System.Drawing.ContentAlignment)
		Me.ttpLog.SetToolTip(Me.chkOnlyEvent, resources.GetString("chkOnlyEvent.ToolTip"))
		Me.chkOnlyEvent.Visible = CType(resources.GetObject("chkOnlyEvent.Visible"), Boolean)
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
		Me.ttpLog.SetToolTip(Me.btnClose, resources.GetString("btnClose.ToolTip"))
		Me.btnClose.Visible = CType(resources.GetObject("btnClose.Visible"), Boolean)
		'
		'chkData1
		'
		Me.chkData1.AccessibleDescription = CType(resources.GetObject("chkData1.AccessibleDescription"), String)
		Me.chkData1.AccessibleName = CType(resources.GetObject("chkData1.AccessibleName"), String)
		Me.chkData1.Anchor = CType(resources.GetObject("chkData1.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.chkData1.Appearance = CType(resources.GetObject("chkData1.Appearance"), System.Windows.Forms.Appearance)
		Me.chkData1.BackgroundImage = CType(resources.GetObject("chkData1.BackgroundImage"), System.Drawing.Image)
		Me.chkData1.CheckAlign = CType(resources.GetObject("chkData1.CheckAlign"), System.Drawing.ContentAlignment)
		Me.chkData1.Dock = CType(resources.GetObject("chkData1.Dock"), System.Windows.Forms.DockStyle)
		Me.chkData1.Enabled = CType(resources.GetObject("chkData1.Enabled"), Boolean)
		Me.chkData1.FlatStyle = CType(resources.GetObject("chkData1.FlatStyle"), System.Windows.Forms.FlatStyle)
		Me.chkData1.Font = CType(resources.GetObject("chkData1.Font"), System.Drawing.Font)
		Me.chkData1.Image = CType(resources.GetObject("chkData1.Image"), System.Drawing.Image)
		Me.chkData1.ImageAlign = CType(resources.GetObject("chkData1.ImageAlign"), System.Drawing.ContentAlignment)
		Me.chkData1.ImageIndex = CType(resources.GetObject("chkData1.ImageIndex"), Integer)
		Me.chkData1.ImeMode = CType(resources.GetObject("chkData1.ImeMode"), System.Windows.Forms.ImeMode)
		Me.chkData1.Location = CType(resources.GetObject("chkData1.Location"), System.Drawing.Point)
		Me.chkData1.Name = "chkData1"
		Me.chkData1.RightToLeft = CType(resources.GetObject("chkData1.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.chkData1.Size = CType(resources.GetObject("chkData1.Size"), System.Drawing.Size)
		Me.chkData1.TabIndex = CType(resources.GetObject("chkData1.TabIndex"), Integer)
		Me.chkData1.Text = resources.GetString("chkData1.Text")
		Me.chkData1.TextAlign = CType(resources.GetObject("chkData1.TextAlign"), System.Drawing.ContentAlignment)
		Me.ttpLog.SetToolTip(Me.chkData1, resources.GetString("chkData1.ToolTip"))
		Me.chkData1.Visible = CType(resources.GetObject("chkData1.Visible"), Boolean)
		'
		'btnRestore
		'
		Me.btnRestore.AccessibleDescription = CType(resources.GetObject("btnRestore.AccessibleDescription"), String)
		Me.btnRestore.AccessibleName = CType(resources.GetObject("btnRestore.AccessibleName"), String)
		Me.btnRestore.Anchor = CType(resources.GetObject("btnRestore.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.btnRestore.BackgroundImage = CType(resources.GetObject("btnRestore.BackgroundImage"), System.Drawing.Image)
		Me.btnRestore.Dock = CType(resources.GetObject("btnRestore.Dock"), System.Windows.Forms.DockStyle)
		Me.btnRestore.Enabled = CType(resources.GetObject("btnRestore.Enabled"), Boolean)
		Me.btnRestore.FlatStyle = CType(resources.GetObject("btnRestore.FlatStyle"), System.Windows.Forms.FlatStyle)
		Me.btnRestore.Font = CType(resources.GetObject("btnRestore.Font"), System.Drawing.Font)
		Me.btnRestore.Image = CType(resources.GetObject("btnRestore.Image"), System.Drawing.Image)
		Me.btnRestore.ImageAlign = CType(resources.GetObject("btnRestore.ImageAlign"), System.Drawing.ContentAlignment)
		Me.btnRestore.ImageIndex = CType(resources.GetObject("btnRestore.ImageIndex"), Integer)
		Me.btnRestore.ImeMode = CType(resources.GetObject("btnRestore.ImeMode"), System.Windows.Forms.ImeMode)
		Me.btnRestore.Location = CType(resources.GetObject("btnRestore.Location"), System.Drawing.Point)
		Me.btnRestore.Name = "btnRestore"
		Me.btnRestore.RightToLeft = CType(resources.GetObject("btnRestore.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.btnRestore.Size = CType(resources.GetObject("btnRestore.Size"), System.Drawing.Size)
		Me.btnRestore.TabIndex = CType(resources.GetObject("btnRestore.TabIndex"), Integer)
		Me.btnRestore.Text = resources.GetString("btnRestore.Text")
		Me.btnRestore.TextAlign = CType(resources.GetObject("btnRestore.TextAlign"), System.Drawing.ContentAlignment)
		Me.ttpLog.SetToolTip(Me.btnRestore, resources.GetString("btnRestore.ToolTip"))
		Me.btnRestore.Visible = CType(resources.GetObject("btnRestore.Visible"), Boolean)
		'
		'chkData2
		'
		Me.chkData2.AccessibleDescription = CType(resources.GetObject("chkData2.AccessibleDescription"), String)
		Me.chkData2.AccessibleName = CType(resources.GetObject("chkData2.AccessibleName"), String)
		Me.chkData2.Anchor = CType(resources.GetObject("chkData2.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.chkData2.Appearance = CType(resources.GetObject("chkData2.Appearance"), System.Windows.Forms.Appearance)
		Me.chkData2.BackgroundImage = CType(resources.GetObject("chkData2.BackgroundImage"), System.Drawing.Image)
		Me.chkData2.CheckAlign = CType(resources.GetObject("chkData2.CheckAlign"), System.Drawing.ContentAlignment)
		Me.chkData2.Dock = CType(resources.GetObject("chkData2.Dock"), System.Windows.Forms.DockStyle)
		Me.chkData2.Enabled = CType(resources.GetObject("chkData2.Enabled"), Boolean)
		Me.chkData2.FlatStyle = CType(resources.GetObject("chkData2.FlatStyle"), System.Windows.Forms.FlatStyle)
		Me.chkData2.Font = CType(resources.GetObject("chkData2.Font"), System.Drawing.Font)
		Me.chkData2.Image = CType(resources.GetObject("chkData2.Image"), System.Drawing.Image)
		Me.chkData2.ImageAlign = CType(resources.GetObject("chkData2.ImageAlign"), System.Drawing.ContentAlignment)
		Me.chkData2.ImageIndex = CType(resources.GetObject("chkData2.ImageIndex"), Integer)
		Me.chkData2.ImeMode = CType(resources.GetObject("chkData2.ImeMode"), System.Windows.Forms.ImeMode)
		Me.chkData2.Location = CType(resources.GetObject("chkData2.Location"), System.Drawing.Point)
		Me.chkData2.Name = "chkData2"
		Me.chkData2.RightToLeft = CType(resources.GetObject("chkData2.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.chkData2.Size = CType(resources.GetObject("chkData2.Size"), System.Drawing.Size)
		Me.chkData2.TabIndex = CType(resources.GetObject("chkData2.TabIndex"), Integer)
		Me.chkData2.Text = resources.GetString("chkData2.Text")
		Me.chkData2.TextAlign = CType(resources.GetObject("chkData2.TextAlign"), System.Drawing.ContentAlignment)
		Me.ttpLog.SetToolTip(Me.chkData2, resources.GetString("chkData2.ToolTip"))
		Me.chkData2.Visible = CType(resources.GetObject("chkData2.Visible"), Boolean)
		'
		'chkData3
		'
		Me.chkData3.AccessibleDescription = CType(resources.GetObject("chkData3.AccessibleDescription"), String)
		Me.chkData3.AccessibleName = CType(resources.GetObject("chkData3.AccessibleName"), String)
		Me.chkData3.Anchor = CType(resources.GetObject("chkData3.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.chkData3.Appearance = CType(resources.GetObject("chkData3.Appearance"), System.Windows.Forms.Appearance)
		Me.chkData3.BackgroundImage = CType(resources.GetObject("chkData3.BackgroundImage"), System.Drawing.Image)
		Me.chkData3.CheckAlign = CType(resources.GetObject("chkData3.CheckAlign"), System.Drawing.ContentAlignment)
		Me.chkData3.Dock = CType(resources.GetObject("chkData3.Dock"), System.Windows.Forms.DockStyle)
		Me.chkData3.Enabled = CType(resources.GetObject("chkData3.Enabled"), Boolean)
		Me.chkData3.FlatStyle = CType(resources.GetObject("chkData3.FlatStyle"), System.Windows.Forms.FlatStyle)
		Me.chkData3.Font = CType(resources.GetObject("chkData3.Font"), System.Drawing.Font)
		Me.chkData3.Image = CType(resources.GetObject("chkData3.Image"), System.Drawing.Image)
		Me.chkData3.ImageAlign = CType(resources.GetObject("chkData3.ImageAlign"), System.Drawing.ContentAlignment)
		Me.chkData3.ImageIndex = CType(resources.GetObject("chkData3.ImageIndex"), Integer)
		Me.chkData3.ImeMode = CType(resources.GetObject("chkData3.ImeMode"), System.Windows.Forms.ImeMode)
		Me.chkData3.Location = CType(resources.GetObject("chkData3.Location"), System.Drawing.Point)
		Me.chkData3.Name = "chkData3"
		Me.chkData3.RightToLeft = CType(resources.GetObject("chkData3.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.chkData3.Size = CType(resources.GetObject("chkData3.Size"), System.Drawing.Size)
		Me.chkData3.TabIndex = CType(resources.GetObject("chkData3.TabIndex"), Integer)
		Me.chkData3.Text = resources.GetString("chkData3.Text")
		Me.chkData3.TextAlign = CType(resources.GetObject("chkData3.TextAlign"), System.Drawing.ContentAlignment)
		Me.ttpLog.SetToolTip(Me.chkData3, resources.GetString("chkData3.ToolTip"))
		Me.chkData3.Visible = CType(resources.GetObject("chkData3.Visible"), Boolean)
		'
		'chkData0
		'
		Me.chkData0.AccessibleDescription = CType(resources.GetObject("chkData0.AccessibleDescription"), String)
		Me.chkData0.AccessibleName = CType(resources.GetObject("chkData0.AccessibleName"), String)
		Me.chkData0.Anchor = CType(resources.GetObject("chkData0.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.chkData0.Appearance = CType(resources.GetObject("chkData0.Appearance"), System.Windows.Forms.Appearance)
		Me.chkData0.BackgroundImage = CType(resources.GetObject("chkData0.BackgroundImage"), System.Drawing.Image)
		Me.chkData0.CheckAlign = CType(resources.GetObject("chkData0.CheckAlign"), System.Drawing.ContentAlignment)
		Me.chkData0.Dock = CType(resources.GetObject("chkData0.Dock"), System.Windows.Forms.DockStyle)
		Me.chkData0.Enabled = CType(resources.GetObject("chkData0.Enabled"), Boolean)
		Me.chkData0.FlatStyle = CType(resources.GetObject("chkData0.FlatStyle"), System.Windows.Forms.FlatStyle)
		Me.chkData0.Font = CType(resources.GetObject("chkData0.Font"), System.Drawing.Font)
		Me.chkData0.Image = CType(resources.GetObject("chkData0.Image"), System.Drawing.Image)
		Me.chkData0.ImageAlign = CType(resources.GetObject("chkData0.ImageAlign"), System.Drawing.ContentAlignment)
		Me.chkData0.ImageIndex = CType(resources.GetObject("chkData0.ImageIndex"), Integer)
		Me.chkData0.ImeMode = CType(resources.GetObject("chkData0.ImeMode"), System.Windows.Forms.ImeMode)
		Me.chkData0.Location = CType(resources.GetObject("chkData0.Location"), System.Drawing.Point)
		Me.chkData0.Name = "chkData0"
		Me.chkData0.RightToLeft = CType(resources.GetObject("chkData0.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.chkData0.Size = CType(resources.GetObject("chkData0.Size"), System.Drawing.Size)
		Me.chkData0.TabIndex = CType(resources.GetObject("chkData0.TabIndex"), Integer)
		Me.chkData0.Text = resources.GetString("chkData0.Text")
		Me.chkData0.TextAlign = CType(resources.GetObject("chkData0.TextAlign"), System.Drawing.ContentAlignment)
		Me.ttpLog.SetToolTip(Me.chkData0, resources.GetString("chkData0.ToolTip"))
		Me.chkData0.Visible = CType(resources.GetObject("chkData0.Visible"), Boolean)
		'
		'pnlListAndGraph
		'
		Me.pnlListAndGraph.AccessibleDescription = CType(resources.GetObject("pnlListAndGraph.AccessibleDescription"), String)
		Me.pnlListAndGraph.AccessibleName = CType(resources.GetObject("pnlListAndGraph.AccessibleName"), String)
		Me.pnlListAndGraph.Anchor = CType(resources.GetObject("pnlListAndGraph.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.pnlListAndGraph.AutoScroll = CType(resources.GetObject("pnlListAndGraph.AutoScroll"), Boolean)
		Me.pnlListAndGraph.AutoScrollMargin = CType(resources.GetObject("pnlListAndGraph.AutoScrollMargin"), System.Drawing.Size)
		Me.pnlListAndGraph.AutoScrollMinSize = CType(resources.GetObject("pnlListAndGraph.AutoScrollMinSize"), System.Drawing.Size)
		Me.pnlListAndGraph.BackgroundImage = CType(resources.GetObject("pnlListAndGraph.BackgroundImage"), System.Drawing.Image)
		Me.pnlListAndGraph.Controls.AddRange(New System.Windows.Forms.Control() {Me.pnlGraph, Me.splGraph, Me.pnlList})
		Me.pnlListAndGraph.Dock = CType(resources.GetObject("pnlListAndGraph.Dock"), System.Windows.Forms.DockStyle)
		Me.pnlListAndGraph.Enabled = CType(resources.GetObject("pnlListAndGraph.Enabled"), Boolean)
		Me.pnlListAndGraph.Font = CType(resources.GetObject("pnlListAndGraph.Font"), System.Drawing.Font)
		Me.pnlListAndGraph.ImeMode = CType(resources.GetObject("pnlListAndGraph.ImeMode"), System.Windows.Forms.ImeMode)
		Me.pnlListAndGraph.Location = CType(resources.GetObject("pnlListAndGraph.Location"), System.Drawing.Point)
		Me.pnlListAndGraph.Name = "pnlListAndGraph"
		Me.pnlListAndGraph.RightToLeft = CType(resources.GetObject("pnlListAndGraph.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.pnlListAndGraph.Size = CType(resources.GetObject("pnlListAndGraph.Size"), System.Drawing.Size)
		Me.pnlListAndGraph.TabIndex = CType(resources.GetObject("pnlListAndGraph.TabIndex"), Integer)
		Me.pnlListAndGraph.Text = resources.GetString("pnlListAndGraph.Text")
		Me.ttpLog.SetToolTip(Me.pnlListAndGraph, resources.GetString("pnlListAndGraph.ToolTip"))
		Me.pnlListAndGraph.Visible = CType(resources.GetObject("pnlListAndGraph.Visible"), Boolean)
		'
		'pnlGraph
		'
		Me.pnlGraph.AccessibleDescription = CType(resources.GetObject("pnlGraph.AccessibleDescription"), String)
		Me.pnlGraph.AccessibleName = CType(resources.GetObject("pnlGraph.AccessibleName"), String)
		Me.pnlGraph.Anchor = CType(resources.GetObject("pnlGraph.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.pnlGraph.AutoScroll = CType(resources.GetObject("pnlGraph.AutoScroll"), Boolean)
		Me.pnlGraph.AutoScrollMargin = CType(resources.GetObject("pnlGraph.AutoScrollMargin"), System.Drawing.Size)
		Me.pnlGraph.AutoScrollMinSize = CType(resources.GetObject("pnlGraph.AutoScrollMinSize"), System.Drawing.Size)
		Me.pnlGraph.BackgroundImage = CType(resources.GetObject("pnlGraph.BackgroundImage"), System.Drawing.Image)
		Me.pnlGraph.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.pnlGraph.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnRestore, Me.btnPrevious, Me.picLogGraph, Me.hsbLogGraph, Me.vsbLogGraph, Me.chkData1, Me.chkData2, Me.chkData3, Me.chkData0, Me.chkEvent})
		Me.pnlGraph.Dock = CType(resources.GetObject("pnlGraph.Dock"), System.Windows.Forms.DockStyle)
		Me.pnlGraph.Enabled = CType(resources.GetObject("pnlGraph.Enabled"), Boolean)
		Me.pnlGraph.Font = CType(resources.GetObject("pnlGraph.Font"), System.Drawing.Font)
		Me.pnlGraph.ImeMode = CType(resources.GetObject("pnlGraph.ImeMode"), System.Windows.Forms.ImeMode)
		Me.pnlGraph.Location = CType(resources.GetObject("pnlGraph.Location"), System.Drawing.Point)
		Me.pnlGraph.Name = "pnlGraph"
		Me.pnlGraph.RightToLeft = CType(resources.GetObject("pnlGraph.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.pnlGraph.Size = CType(resources.GetObject("pnlGraph.Size"), System.Drawing.Size)
		Me.pnlGraph.TabIndex = CType(resources.GetObject("pnlGraph.TabIndex"), Integer)
		Me.pnlGraph.Text = resources.GetString("pnlGraph.Text")
		Me.ttpLog.SetToolTip(Me.pnlGraph, resources.GetString("pnlGraph.ToolTip"))
		Me.pnlGraph.Visible = CType(resources.GetObject("pnlGraph.Visible"), Boolean)
		'
		'btnPrevious
		'
		Me.btnPrevious.AccessibleDescription = CType(resources.GetObject("btnPrevious.AccessibleDescription"), String)
		Me.btnPrevious.AccessibleName = CType(resources.GetObject("btnPrevious.AccessibleName"), String)
		Me.btnPrevious.Anchor = CType(resources.GetObject("btnPrevious.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.btnPrevious.BackgroundImage = CType(resources.GetObject("btnPrevious.BackgroundImage"), System.Drawing.Image)
		Me.btnPrevious.Dock = CType(resources.GetObject("btnPrevious.Dock"), System.Windows.Forms.DockStyle)
		Me.btnPrevious.Enabled = CType(resources.GetObject("btnPrevious.Enabled"), Boolean)
		Me.btnPrevious.FlatStyle = CType(resources.GetObject("btnPrevious.FlatStyle"), System.Windows.Forms.FlatStyle)
		Me.btnPrevious.Font = CType(resources.GetObject("btnPrevious.Font"), System.Drawing.Font)
		Me.btnPrevious.Image = CType(resources.GetObject("btnPrevious.Image"), System.Drawing.Image)
		Me.btnPrevious.ImageAlign = CType(resources.GetObject("btnPrevious.ImageAlign"), System.Drawing.ContentAlignment)
		Me.btnPrevious.ImageIndex = CType(resources.GetObject("btnPrevious.ImageIndex"), Integer)
		Me.btnPrevious.ImeMode = CType(resources.GetObject("btnPrevious.ImeMode"), System.Windows.Forms.ImeMode)
		Me.btnPrevious.Location = CType(resources.GetObject("btnPrevious.Location"), System.Drawing.Point)
		Me.btnPrevious.Name = "btnPrevious"
		Me.btnPrevious.RightToLeft = CType(resources.GetObject("btnPrevious.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.btnPrevious.Size = CType(resources.GetObject("btnPrevious.Size"), System.Drawing.Size)
		Me.btnPrevious.TabIndex = CType(resources.GetObject("btnPrevious.TabIndex"), Integer)
		Me.btnPrevious.Text = resources.GetString("btnPrevious.Text")
		Me.btnPrevious.TextAlign = CType(resources.GetObject("btnPrevious.TextAlign"), System.Drawing.ContentAlignment)
		Me.ttpLog.SetToolTip(Me.btnPrevious, resources.GetString("btnPrevious.ToolTip"))
		Me.btnPrevious.Visible = CType(resources.GetObject("btnPrevious.Visible"), Boolean)
		'
		'picLogGraph
		'
		Me.picLogGraph.AccessibleDescription = CType(resources.GetObject("picLogGraph.AccessibleDescription"), String)
		Me.picLogGraph.AccessibleName = CType(resources.GetObject("picLogGraph.AccessibleName"), String)
		Me.picLogGraph.Anchor = CType(resources.GetObject("picLogGraph.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.picLogGraph.BackColor = System.Drawing.SystemColors.Window
		Me.picLogGraph.BackgroundImage = CType(resources.GetObject("picLogGraph.BackgroundImage"), System.Drawing.Image)
		Me.picLogGraph.Cursor = System.Windows.Forms.Cursors.Cross
		Me.picLogGraph.Dock = CType(resources.GetObject("picLogGraph.Dock"), System.Windows.Forms.DockStyle)
		Me.picLogGraph.Enabled = CType(resources.GetObject("picLogGraph.Enabled"), Boolean)
		Me.picLogGraph.Font = CType(resources.GetObject("picLogGraph.Font"), System.Drawing.Font)
		Me.picLogGraph.Image = CType(resources.GetObject("picLogGraph.Image"), System.Drawing.Image)
		Me.picLogGraph.ImeMode = CType(resources.GetObject("picLogGraph.ImeMode"), System.Windows.Forms.ImeMode)
		Me.picLogGraph.Location = CType(resources.GetObject("picLogGraph.Location"), System.Drawing.Point)
		Me.picLogGraph.Name = "picLogGraph"
		Me.picLogGraph.RightToLeft = CType(resources.GetObject("picLogGraph.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.picLogGraph.Size = CType(resources.GetObject("picLogGraph.Size"), System.Drawing.Size)
		Me.picLogGraph.SizeMode = CType(resources.GetObject("picLogGraph.SizeMode"), System.Windows.Forms.PictureBoxSizeMode)
		Me.picLogGraph.TabIndex = CType(resources.GetObject("picLogGraph.TabIndex"), Integer)
		Me.picLogGraph.TabStop = False
		Me.picLogGraph.Text = resources.GetString("picLogGraph.Text")
		Me.ttpLog.SetToolTip(Me.picLogGraph, resources.GetString("picLogGraph.ToolTip"))
		Me.picLogGraph.Visible = CType(resources.GetObject("picLogGraph.Visible"), Boolean)
		'
		'hsbLogGraph
		'
		Me.hsbLogGraph.AccessibleDescription = CType(resources.GetObject("hsbLogGraph.AccessibleDescription"), String)
		Me.hsbLogGraph.AccessibleName = CType(resources.GetObject("hsbLogGraph.AccessibleName"), String)
		Me.hsbLogGraph.Anchor = CType(resources.GetObject("hsbLogGraph.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.hsbLogGraph.BackgroundImage = CType(resources.GetObject("hsbLogGraph.BackgroundImage"), System.Drawing.Image)
		Me.hsbLogGraph.Dock = CType(resources.GetObject("hsbLogGraph.Dock"), System.Windows.Forms.DockStyle)
		Me.hsbLogGraph.Enabled = CType(resources.GetObject("hsbLogGraph.Enabled"), Boolean)
		Me.hsbLogGraph.Font = CType(resources.GetObject("hsbLogGraph.Font"), System.Drawing.Font)
		Me.hsbLogGraph.ImeMode = CType(resources.GetObject("hsbLogGraph.ImeMode"), System.Windows.Forms.ImeMode)
		Me.hsbLogGraph.Location = CType(resources.GetObject("hsbLogGraph.Location"), System.Drawing.Point)
		Me.hsbLogGraph.Name = "hsbLogGraph"
		Me.hsbLogGraph.RightToLeft = CType(resources.GetObject("hsbLogGraph.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.hsbLogGraph.Size = CType(resources.GetObject("hsbLogGraph.Size"), System.Drawing.Size)
		Me.hsbLogGraph.TabIndex = CType(resources.GetObject("hsbLogGraph.TabIndex"), Integer)
		Me.ttpLog.SetToolTip(Me.hsbLogGraph, resources.GetString("hsbLogGraph.ToolTip"))
		Me.hsbLogGraph.Visible = CType(resources.GetObject("hsbLogGraph.Visible"), Boolean)
		'
		'vsbLogGraph
		'
		Me.vsbLogGraph.AccessibleDescription = CType(resources.GetObject("vsbLogGraph.AccessibleDescription"), String)
		Me.vsbLogGraph.AccessibleName = CType(resources.GetObject("vsbLogGraph.AccessibleName"), String)
		Me.vsbLogGraph.Anchor = CType(resources.GetObject("vsbLogGraph.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.vsbLogGraph.BackgroundImage = CType(resources.GetObject("vsbLogGraph.BackgroundImage"), System.Drawing.Image)
		Me.vsbLogGraph.Dock = CType(resources.GetObject("vsbLogGraph.Dock"), System.Windows.Forms.DockStyle)
		Me.vsbLogGraph.Enabled = CType(resources.GetObject("vsbLogGraph.Enabled"), Boolean)
		Me.vsbLogGraph.Font = CType(resources.GetObject("vsbLogGraph.Font"), System.Drawing.Font)
		Me.vsbLogGraph.ImeMode = CType(resources.GetObject("vsbLogGraph.ImeMode"), System.Windows.Forms.ImeMode)
		Me.vsbLogGraph.Location = CType(resources.GetObject("vsbLogGraph.Location"), System.Drawing.Point)
		Me.vsbLogGraph.Name = "vsbLogGraph"
		Me.vsbLogGraph.RightToLeft = CType(resources.GetObject("vsbLogGraph.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.vsbLogGraph.Size = CType(resources.GetObject("vsbLogGraph.Size"), System.Drawing.Size)
		Me.vsbLogGraph.TabIndex = CType(resources.GetObject("vsbLogGraph.TabIndex"), Integer)
		Me.ttpLog.SetToolTip(Me.vsbLogGraph, resources.GetString("vsbLogGraph.ToolTip"))
		Me.vsbLogGraph.Visible = CType(resources.GetObject("vsbLogGraph.Visible"), Boolean)
		'
		'chkEvent
		'
		Me.chkEvent.AccessibleDescription = CType(resources.GetObject("chkEvent.AccessibleDescription"), String)
		Me.chkEvent.AccessibleName = CType(resources.GetObject("chkEvent.AccessibleName"), String)
		Me.chkEvent.Anchor = CType(resources.GetObject("chkEvent.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.chkEvent.Appearance = CType(resources.GetObject("chkEvent.Appearance"), System.Windows.Forms.Appearance)
		Me.chkEvent.BackgroundImage = CType(resources.GetObject("chkEvent.BackgroundImage"), System.Drawing.Image)
		Me.chkEvent.CheckAlign = CType(resources.GetObject("chkEvent.CheckAlign"), System.Drawing.ContentAlignment)
		Me.chkEvent.Dock = CType(resources.GetObject("chkEvent.Dock"), System.Windows.Forms.DockStyle)
		Me.chkEvent.Enabled = CType(resources.GetObject("chkEvent.Enabled"), Boolean)
		Me.chkEvent.FlatStyle = CType(resources.GetObject("chkEvent.FlatStyle"), System.Windows.Forms.FlatStyle)
		Me.chkEvent.Font = CType(resources.GetObject("chkEvent.Font"), System.Drawing.Font)
		Me.chkEvent.Image = CType(resources.GetObject("chkEvent.Image"), System.Drawing.Image)
		Me.chkEvent.ImageAlign = CType(resources.GetObject("chkEvent.ImageAlign"), System.Drawing.ContentAlignment)
		Me.chkEvent.ImageIndex = CType(resources.GetObject("chkEvent.ImageIndex"), Integer)
		Me.chkEvent.ImeMode = CType(resources.GetObject("chkEvent.ImeMode"), System.Windows.Forms.ImeMode)
		Me.chkEvent.Location = CType(resources.GetObject("chkEvent.Location"), System.Drawing.Point)
		Me.chkEvent.Name = "chkEvent"
		Me.chkEvent.RightToLeft = CType(resources.GetObject("chkEvent.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.chkEvent.Size = CType(resources.GetObject("chkEvent.Size"), System.Drawing.Size)
		Me.chkEvent.TabIndex = CType(resources.GetObject("chkEvent.TabIndex"), Integer)
		Me.chkEvent.Text = resources.GetString("chkEvent.Text")
		Me.chkEvent.TextAlign = CType(resources.GetObject("chkEvent.TextAlign"), System.Drawing.ContentAlignment)
		Me.ttpLog.SetToolTip(Me.chkEvent, resources.GetString("chkEvent.ToolTip"))
		Me.chkEvent.Visible = CType(resources.GetObject("chkEvent.Visible"), Boolean)
		'
		'splGraph
		'
		Me.splGraph.AccessibleDescription = CType(resources.GetObject("splGraph.AccessibleDescription"), String)
		Me.splGraph.AccessibleName = CType(resources.GetObject("splGraph.AccessibleName"), String)
		Me.splGraph.Anchor = CType(resources.GetObject("splGraph.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.splGraph.BackgroundImage = CType(resources.GetObject("splGraph.BackgroundImage"), System.Drawing.Image)
		Me.splGraph.Dock = CType(resources.GetObject("splGraph.Dock"), System.Windows.Forms.DockStyle)
		Me.splGraph.Enabled = CType(resources.GetObject("splGraph.Enabled"), Boolean)
		Me.splGraph.Font = CType(resources.GetObject("splGraph.Font"), System.Drawing.Font)
		Me.splGraph.ImeMode = CType(resources.GetObject("splGraph.ImeMode"), System.Windows.Forms.ImeMode)
		Me.splGraph.Location = CType(resources.GetObject("splGraph.Location"), System.Drawing.Point)
		Me.splGraph.MinExtra = CType(resources.GetObject("splGraph.MinExtra"), Integer)
		Me.splGraph.MinSize = CType(resources.GetObject("splGraph.MinSize"), Integer)
		Me.splGraph.Name = "splGraph"
		Me.splGraph.RightToLeft = CType(resources.GetObject("splGraph.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.splGraph.Size = CType(resources.GetObject("splGraph.Size"), System.Drawing.Size)
		Me.splGraph.TabIndex = CType(resources.GetObject("splGraph.TabIndex"), Integer)
		Me.splGraph.TabStop = False
		Me.ttpLog.SetToolTip(Me.splGraph, resources.GetString("splGraph.ToolTip"))
		Me.splGraph.Visible = CType(resources.GetObject("splGraph.Visible"), Boolean)
		'
		'pnlList
		'
		Me.pnlList.AccessibleDescription = CType(resources.GetObject("pnlList.AccessibleDescription"), String)
		Me.pnlList.AccessibleName = CType(resources.GetObject("pnlList.AccessibleName"), String)
		Me.pnlList.Anchor = CType(resources.GetObject("pnlList.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.pnlList.AutoScroll = CType(resources.GetObject("pnlList.AutoScroll"), Boolean)
		Me.pnlList.AutoScrollMargin = CType(resources.GetObject("pnlList.AutoScrollMargin"), System.Drawing.Size)
		Me.pnlList.AutoScrollMinSize = CType(resources.GetObject("pnlList.AutoScrollMinSize"), System.Drawing.Size)
		Me.pnlList.BackgroundImage = CType(resources.GetObject("pnlList.BackgroundImage"), System.Drawing.Image)
		Me.pnlList.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.pnlList.Controls.AddRange(New System.Windows.Forms.Control() {Me.lvwLogList, Me.chkOnlyEvent})
		Me.pnlList.Dock = CType(resources.GetObject("pnlList.Dock"), System.Windows.Forms.DockStyle)
		Me.pnlList.Enabled = CType(resources.GetObject("pnlList.Enabled"), Boolean)
		Me.pnlList.Font = CType(resources.GetObject("pnlList.Font"), System.Drawing.Font)
		Me.pnlList.ImeMode = CType(resources.GetObject("pnlList.ImeMode"), System.Windows.Forms.ImeMode)
		Me.pnlList.Location = CType(resources.GetObject("pnlList.Location"), System.Drawing.Point)
		Me.pnlList.Name = "pnlList"
		Me.pnlList.RightToLeft = CType(resources.GetObject("pnlList.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.pnlList.Size = CType(resources.GetObject("pnlList.Size"), System.Drawing.Size)
		Me.pnlList.TabIndex = CType(resources.GetObject("pnlList.TabIndex"), Integer)
		Me.pnlList.Text = resources.GetString("pnlList.Text")
		Me.ttpLog.SetToolTip(Me.pnlList, resources.GetString("pnlList.ToolTip"))
		Me.pnlList.Visible = CType(resources.GetObject("pnlList.Visible"), Boolean)
		'
		'lvwLogList
		'
		Me.lvwLogList.AccessibleDescription = CType(resources.GetObject("lvwLogList.AccessibleDescription"), String)
		Me.lvwLogList.AccessibleName = CType(resources.GetObject("lvwLogList.AccessibleName"), String)
		Me.lvwLogList.Alignment = CType(resources.GetObject("lvwLogList.Alignment"), System.Windows.Forms.ListViewAlignment)
		Me.lvwLogList.Anchor = CType(resources.GetObject("lvwLogList.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.lvwLogList.BackgroundImage = CType(resources.GetObject("lvwLogList.BackgroundImage"), System.Drawing.Image)
		Me.lvwLogList.Dock = CType(resources.GetObject("lvwLogList.Dock"), System.Windows.Forms.DockStyle)
		Me.lvwLogList.Enabled = CType(resources.GetObject("lvwLogList.Enabled"), Boolean)
		Me.lvwLogList.Font = CType(resources.GetObject("lvwLogList.Font"), System.Drawing.Font)
		Me.lvwLogList.FullRowSelect = True
		Me.lvwLogList.GridLines = True
		Me.lvwLogList.HideSelection = False
		Me.lvwLogList.ImeMode = CType(resources.GetObject("lvwLogList.ImeMode"), System.Windows.Forms.ImeMode)
		Me.lvwLogList.LabelWrap = CType(resources.GetObject("lvwLogList.LabelWrap"), Boolean)
		Me.lvwLogList.Location = CType(resources.GetObject("lvwLogList.Location"), System.Drawing.Point)
		Me.lvwLogList.MultiSelect = False
		Me.lvwLogList.Name = "lvwLogList"
		Me.lvwLogList.RightToLeft = CType(resources.GetObject("lvwLogList.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.lvwLogList.Size = CType(resources.GetObject("lvwLogList.Size"), System.Drawing.Size)
		Me.lvwLogList.TabIndex = CType(resources.GetObject("lvwLogList.TabIndex"), Integer)
		Me.lvwLogList.Text = resources.GetString("lvwLogList.Text")
		Me.ttpLog.SetToolTip(Me.lvwLogList, resources.GetString("lvwLogList.ToolTip"))
		Me.lvwLogList.View = System.Windows.Forms.View.Details
		Me.lvwLogList.Visible = CType(resources.GetObject("lvwLogList.Visible"), Boolean)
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
		Me.pnlBase.Controls.AddRange(New System.Windows.Forms.Control() {Me.pnlListAndGraph, Me.splHeader, Me.pnlHeader})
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
		Me.ttpLog.SetToolTip(Me.pnlBase, resources.GetString("pnlBase.ToolTip"))
		Me.pnlBase.Visible = CType(resources.GetObject("pnlBase.Visible"), Boolean)
		'
		'splHeader
		'
		Me.splHeader.AccessibleDescription = CType(resources.GetObject("splHeader.AccessibleDescription"), String)
		Me.splHeader.AccessibleName = CType(resources.GetObject("splHeader.AccessibleName"), String)
		Me.splHeader.Anchor = CType(resources.GetObject("splHeader.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.splHeader.BackgroundImage = CType(resources.GetObject("splHeader.BackgroundImage"), System.Drawing.Image)
		Me.splHeader.Dock = CType(resources.GetObject("splHeader.Dock"), System.Windows.Forms.DockStyle)
		Me.splHeader.Enabled = CType(resources.GetObject("splHeader.Enabled"), Boolean)
		Me.splHeader.Font = CType(resources.GetObject("splHeader.Font"), System.Drawing.Font)
		Me.splHeader.ImeMode = CType(resources.GetObject("splHeader.ImeMode"), System.Windows.Forms.ImeMode)
		Me.splHeader.Location = CType(resources.GetObject("splHeader.Location"), System.Drawing.Point)
		Me.splHeader.MinExtra = CType(resources.GetObject("splHeader.MinExtra"), Integer)
		Me.splHeader.MinSize = CType(resources.GetObject("splHeader.MinSize"), Integer)
		Me.splHeader.Name = "splHeader"
		Me.splHeader.RightToLeft = CType(resources.GetObject("splHeader.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.splHeader.Size = CType(resources.GetObject("splHeader.Size"), System.Drawing.Size)
		Me.splHeader.TabIndex = CType(resources.GetObject("splHeader.TabIndex"), Integer)
		Me.splHeader.TabStop = False
		Me.ttpLog.SetToolTip(Me.splHeader, resources.GetString("splHeader.ToolTip"))
		Me.splHeader.Visible = CType(resources.GetObject("splHeader.Visible"), Boolean)
		'
		'pnlHeader
		'
		Me.pnlHeader.AccessibleDescription = CType(resources.GetObject("pnlHeader.AccessibleDescription"), String)
		Me.pnlHeader.AccessibleName = CType(resources.GetObject("pnlHeader.AccessibleName"), String)
		Me.pnlHeader.Anchor = CType(resources.GetObject("pnlHeader.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.pnlHeader.AutoScroll = CType(resources.GetObject("pnlHeader.AutoScroll"), Boolean)
		Me.pnlHeader.AutoScrollMargin = CType(resources.GetObject("pnlHeader.AutoScrollMargin"), System.Drawing.Size)
		Me.pnlHeader.AutoScrollMinSize = CType(resources.GetObject("pnlHeader.AutoScrollMinSize"), System.Drawing.Size)
		Me.pnlHeader.BackgroundImage = CType(resources.GetObject("pnlHeader.BackgroundImage"), System.Drawing.Image)
		Me.pnlHeader.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.pnlHeader.Controls.AddRange(New System.Windows.Forms.Control() {Me.lhdHeader})
		Me.pnlHeader.Dock = CType(resources.GetObject("pnlHeader.Dock"), System.Windows.Forms.DockStyle)
		Me.pnlHeader.Enabled = CType(resources.GetObject("pnlHeader.Enabled"), Boolean)
		Me.pnlHeader.Font = CType(resources.GetObject("pnlHeader.Font"), System.Drawing.Font)
		Me.pnlHeader.ImeMode = CType(resources.GetObject("pnlHeader.ImeMode"), System.Windows.Forms.ImeMode)
		Me.pnlHeader.Location = CType(resources.GetObject("pnlHeader.Location"), System.Drawing.Point)
		Me.pnlHeader.Name = "pnlHeader"
		Me.pnlHeader.RightToLeft = CType(resources.GetObject("pnlHeader.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.pnlHeader.Size = CType(resources.GetObject("pnlHeader.Size"), System.Drawing.Size)
		Me.pnlHeader.TabIndex = CType(resources.GetObject("pnlHeader.TabIndex"), Integer)
		Me.pnlHeader.Text = resources.GetString("pnlHeader.Text")
		Me.ttpLog.SetToolTip(Me.pnlHeader, resources.GetString("pnlHeader.ToolTip"))
		Me.pnlHeader.Visible = CType(resources.GetObject("pnlHeader.Visible"), Boolean)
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
		Me.ttpLog.SetToolTip(Me.lhdHeader, resources.GetString("lhdHeader.ToolTip"))
		Me.lhdHeader.Visible = CType(resources.GetObject("lhdHeader.Visible"), Boolean)
		'
		'frmTrend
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
		Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.pnlBase, Me.btnClose, Me.btnLeftRight, Me.btnUpDown, Me.btnRightLeft, Me.btnDownUp, Me.pnlOutput, Me.btnHeader, Me.pnlHC})
		Me.Dock = CType(resources.GetObject("$this.Dock"), System.Windows.Forms.DockStyle)
		Me.Enabled = CType(resources.GetObject("$this.Enabled"), Boolean)
		Me.Font = CType(resources.GetObject("$this.Font"), System.Drawing.Font)
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.ImeMode = CType(resources.GetObject("$this.ImeMode"), System.Windows.Forms.ImeMode)
		Me.Location = CType(resources.GetObject("$this.Location"), System.Drawing.Point)
		Me.MaximumSize = CType(resources.GetObject("$this.MaximumSize"), System.Drawing.Size)
		Me.MinimumSize = CType(resources.GetObject("$this.MinimumSize"), System.Drawing.Size)
		Me.Name = "frmTrend"
		Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
		Me.StartPosition = CType(resources.GetObject("$this.StartPosition"), System.Windows.Forms.FormStartPosition)
		Me.Text = resources.GetString("$this.Text")
		Me.ttpLog.SetToolTip(Me, resources.GetString("$this.ToolTip"))
		Me.Visible = CType(resources.GetObject("$this.Visible"), Boolean)
		Me.pnlHC.ResumeLayout(False)
		Me.pnlOutput.ResumeLayout(False)
		Me.pnlListAndGraph.ResumeLayout(False)
		Me.pnlGraph.ResumeLayout(False)
		Me.pnlList.ResumeLayout(False)
		Me.pnlBase.ResumeLayout(False)
		Me.pnlHeader.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub

#End Region

End Class
