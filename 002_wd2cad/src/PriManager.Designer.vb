<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PriManager
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PriManager))
        Me.DetFrm = New System.Windows.Forms.GroupBox()
        Me.DatGrd = New System.Windows.Forms.DataGridView()
        Me.ItmFld = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ItmVal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TooBar = New System.Windows.Forms.ToolStrip()
        Me.SepOne = New System.Windows.Forms.ToolStripSeparator()
        Me.LnkVal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LnkGrd = New System.Windows.Forms.DataGridView()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.OptRun = New System.Windows.Forms.Button()
        Me.OptDel = New System.Windows.Forms.Button()
        Me.OptUpd = New System.Windows.Forms.Button()
        Me.OptZom = New System.Windows.Forms.Button()
        Me.LnkLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.CtrLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.SplCon = New System.Windows.Forms.SplitContainer()
        Me.LnkFrm = New System.Windows.Forms.GroupBox()
        Me.ImgLst = New System.Windows.Forms.ImageList(Me.components)
        Me.TbrCpy = New System.Windows.Forms.ToolStripButton()
        Me.TbrSav = New System.Windows.Forms.ToolStripButton()
        Me.TbrPrt = New System.Windows.Forms.ToolStripButton()
        Me.TbrTbl = New System.Windows.Forms.ToolStripButton()
        Me.TbrExl = New System.Windows.Forms.ToolStripButton()
        Me.TbrWrd = New System.Windows.Forms.ToolStripButton()
        Me.DetFrm.SuspendLayout()
        CType(Me.DatGrd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TooBar.SuspendLayout()
        CType(Me.LnkGrd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.BtnLyo.SuspendLayout()
        Me.LnkLyo.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.CtrLyo.SuspendLayout()
        Me.SplCon.Panel1.SuspendLayout()
        Me.SplCon.Panel2.SuspendLayout()
        Me.SplCon.SuspendLayout()
        Me.LnkFrm.SuspendLayout()
        Me.SuspendLayout()
        '
        'DetFrm
        '
        Me.DetFrm.BackColor = System.Drawing.SystemColors.Control
        Me.DetFrm.Controls.Add(Me.DatGrd)
        Me.DetFrm.Controls.Add(Me.TooBar)
        Me.DetFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DetFrm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.DetFrm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DetFrm.Location = New System.Drawing.Point(0, 0)
        Me.DetFrm.Margin = New System.Windows.Forms.Padding(6, 3, 3, 3)
        Me.DetFrm.Name = "DetFrm"
        Me.DetFrm.Padding = New System.Windows.Forms.Padding(9, 6, 9, 9)
        Me.DetFrm.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DetFrm.Size = New System.Drawing.Size(439, 448)
        Me.DetFrm.TabIndex = 1
        Me.DetFrm.TabStop = False
        Me.DetFrm.Text = "Item Details"
        '
        'DatGrd
        '
        Me.DatGrd.AllowUserToAddRows = False
        Me.DatGrd.AllowUserToDeleteRows = False
        Me.DatGrd.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.DatGrd.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.DatGrd.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DatGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DatGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ItmFld, Me.ItmVal})
        Me.DatGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DatGrd.Location = New System.Drawing.Point(9, 45)
        Me.DatGrd.Margin = New System.Windows.Forms.Padding(6)
        Me.DatGrd.Name = "DatGrd"
        Me.DatGrd.ReadOnly = True
        Me.DatGrd.RowHeadersVisible = False
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DatGrd.RowsDefaultCellStyle = DataGridViewCellStyle1
        Me.DatGrd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DatGrd.Size = New System.Drawing.Size(421, 394)
        Me.DatGrd.TabIndex = 15
        '
        'ItmFld
        '
        Me.ItmFld.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.ItmFld.DefaultCellStyle = DataGridViewCellStyle2
        Me.ItmFld.HeaderText = "Field"
        Me.ItmFld.Name = "ItmFld"
        Me.ItmFld.ReadOnly = True
        Me.ItmFld.Width = 54
        '
        'ItmVal
        '
        Me.ItmVal.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ItmVal.DefaultCellStyle = DataGridViewCellStyle3
        Me.ItmVal.HeaderText = "Value"
        Me.ItmVal.Name = "ItmVal"
        Me.ItmVal.ReadOnly = True
        '
        'TooBar
        '
        Me.TooBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TooBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TbrCpy, Me.TbrSav, Me.TbrPrt, Me.SepOne, Me.TbrTbl, Me.TbrExl, Me.TbrWrd})
        Me.TooBar.Location = New System.Drawing.Point(9, 19)
        Me.TooBar.Name = "TooBar"
        Me.TooBar.Padding = New System.Windows.Forms.Padding(0, 0, 0, 3)
        Me.TooBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.TooBar.Size = New System.Drawing.Size(421, 26)
        Me.TooBar.TabIndex = 28
        '
        'SepOne
        '
        Me.SepOne.Name = "SepOne"
        Me.SepOne.Size = New System.Drawing.Size(6, 23)
        '
        'LnkVal
        '
        Me.LnkVal.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.LnkVal.HeaderText = "Insert Instance"
        Me.LnkVal.Name = "LnkVal"
        Me.LnkVal.ReadOnly = True
        '
        'LnkGrd
        '
        Me.LnkGrd.AllowUserToAddRows = False
        Me.LnkGrd.AllowUserToDeleteRows = False
        Me.LnkGrd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.LnkGrd.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.LnkVal})
        Me.LnkGrd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LnkGrd.Location = New System.Drawing.Point(3, 28)
        Me.LnkGrd.Name = "LnkGrd"
        Me.LnkGrd.RowHeadersVisible = False
        Me.LnkGrd.Size = New System.Drawing.Size(201, 389)
        Me.LnkGrd.TabIndex = 6
        '
        'BtnLyo
        '
        Me.BtnLyo.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnLyo.ColumnCount = 4
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.BtnLyo.Controls.Add(Me.OptRun, 3, 0)
        Me.BtnLyo.Controls.Add(Me.OptDel, 2, 0)
        Me.BtnLyo.Controls.Add(Me.OptUpd, 1, 0)
        Me.BtnLyo.Controls.Add(Me.OptZom, 0, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(3, 0)
        Me.BtnLyo.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(201, 25)
        Me.BtnLyo.TabIndex = 5
        '
        'OptRun
        '
        Me.OptRun.AutoSize = True
        Me.OptRun.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.OptRun.BackColor = System.Drawing.SystemColors.Control
        Me.OptRun.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptRun.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OptRun.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.OptRun.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptRun.Location = New System.Drawing.Point(150, 0)
        Me.OptRun.Margin = New System.Windows.Forms.Padding(0)
        Me.OptRun.Name = "OptRun"
        Me.OptRun.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptRun.Size = New System.Drawing.Size(51, 25)
        Me.OptRun.TabIndex = 4
        Me.OptRun.Text = "Launch"
        Me.OptRun.UseVisualStyleBackColor = True
        '
        'OptDel
        '
        Me.OptDel.AutoSize = True
        Me.OptDel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.OptDel.BackColor = System.Drawing.SystemColors.Control
        Me.OptDel.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptDel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OptDel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.OptDel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptDel.Location = New System.Drawing.Point(100, 0)
        Me.OptDel.Margin = New System.Windows.Forms.Padding(0)
        Me.OptDel.Name = "OptDel"
        Me.OptDel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptDel.Size = New System.Drawing.Size(50, 25)
        Me.OptDel.TabIndex = 3
        Me.OptDel.Text = "Delete"
        Me.OptDel.UseVisualStyleBackColor = True
        '
        'OptUpd
        '
        Me.OptUpd.AutoSize = True
        Me.OptUpd.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.OptUpd.BackColor = System.Drawing.SystemColors.Control
        Me.OptUpd.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptUpd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OptUpd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.OptUpd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptUpd.Location = New System.Drawing.Point(50, 0)
        Me.OptUpd.Margin = New System.Windows.Forms.Padding(0)
        Me.OptUpd.Name = "OptUpd"
        Me.OptUpd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptUpd.Size = New System.Drawing.Size(50, 25)
        Me.OptUpd.TabIndex = 2
        Me.OptUpd.Text = "Update"
        Me.OptUpd.UseVisualStyleBackColor = True
        '
        'OptZom
        '
        Me.OptZom.AutoSize = True
        Me.OptZom.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.OptZom.BackColor = System.Drawing.SystemColors.Control
        Me.OptZom.Cursor = System.Windows.Forms.Cursors.Default
        Me.OptZom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OptZom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.OptZom.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OptZom.Location = New System.Drawing.Point(0, 0)
        Me.OptZom.Margin = New System.Windows.Forms.Padding(0)
        Me.OptZom.Name = "OptZom"
        Me.OptZom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OptZom.Size = New System.Drawing.Size(50, 25)
        Me.OptZom.TabIndex = 1
        Me.OptZom.Text = "Zoom"
        Me.OptZom.UseVisualStyleBackColor = True
        '
        'LnkLyo
        '
        Me.LnkLyo.ColumnCount = 1
        Me.LnkLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.LnkLyo.Controls.Add(Me.LnkGrd, 0, 1)
        Me.LnkLyo.Controls.Add(Me.BtnLyo, 0, 0)
        Me.LnkLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LnkLyo.Location = New System.Drawing.Point(9, 19)
        Me.LnkLyo.Name = "LnkLyo"
        Me.LnkLyo.RowCount = 2
        Me.LnkLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.LnkLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.LnkLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.LnkLyo.Size = New System.Drawing.Size(207, 420)
        Me.LnkLyo.TabIndex = 3
        '
        'Cancel
        '
        Me.Cancel.BackColor = System.Drawing.SystemColors.Control
        Me.Cancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Cancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Cancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cancel.Location = New System.Drawing.Point(0, 0)
        Me.Cancel.Margin = New System.Windows.Forms.Padding(0)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cancel.Size = New System.Drawing.Size(77, 29)
        Me.Cancel.TabIndex = 2
        Me.Cancel.Text = "Close"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.CtrLyo, 0, 1)
        Me.FrmLyo.Controls.Add(Me.SplCon, 0, 0)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(6, 6)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 2
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.Size = New System.Drawing.Size(676, 489)
        Me.FrmLyo.TabIndex = 6
        '
        'CtrLyo
        '
        Me.CtrLyo.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.CtrLyo.ColumnCount = 2
        Me.CtrLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.CtrLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.CtrLyo.Controls.Add(Me.Cancel, 0, 0)
        Me.CtrLyo.Controls.Add(Me.ShoHlp, 1, 0)
        Me.CtrLyo.Location = New System.Drawing.Point(261, 457)
        Me.CtrLyo.Name = "CtrLyo"
        Me.CtrLyo.RowCount = 1
        Me.CtrLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.CtrLyo.Size = New System.Drawing.Size(154, 29)
        Me.CtrLyo.TabIndex = 6
        '
        'ShoHlp
        '
        Me.ShoHlp.BackColor = System.Drawing.SystemColors.Control
        Me.ShoHlp.Cursor = System.Windows.Forms.Cursors.Default
        Me.ShoHlp.DialogResult = System.Windows.Forms.DialogResult.None
        Me.ShoHlp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ShoHlp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ShoHlp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ShoHlp.Location = New System.Drawing.Point(77, 0)
        Me.ShoHlp.Margin = New System.Windows.Forms.Padding(0)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShoHlp.Size = New System.Drawing.Size(77, 29)
        Me.ShoHlp.TabIndex = 3
        Me.ShoHlp.Text = "Help"
        Me.ShoHlp.UseVisualStyleBackColor = True
        '
        'SplCon
        '
        Me.SplCon.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplCon.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplCon.Location = New System.Drawing.Point(3, 3)
        Me.SplCon.Name = "SplCon"
        '
        'SplCon.Panel1
        '
        Me.SplCon.Panel1.Controls.Add(Me.LnkFrm)
        '
        'SplCon.Panel2
        '
        Me.SplCon.Panel2.Controls.Add(Me.DetFrm)
        Me.SplCon.Size = New System.Drawing.Size(670, 448)
        Me.SplCon.SplitterDistance = 225
        Me.SplCon.SplitterWidth = 6
        Me.SplCon.TabIndex = 4
        '
        'LnkFrm
        '
        Me.LnkFrm.Controls.Add(Me.LnkLyo)
        Me.LnkFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LnkFrm.Location = New System.Drawing.Point(0, 0)
        Me.LnkFrm.Name = "LnkFrm"
        Me.LnkFrm.Padding = New System.Windows.Forms.Padding(9, 6, 9, 9)
        Me.LnkFrm.Size = New System.Drawing.Size(225, 448)
        Me.LnkFrm.TabIndex = 0
        Me.LnkFrm.TabStop = False
        Me.LnkFrm.Text = "Drawing Links"
        '
        'ImgLst
        '
        Me.ImgLst.ImageStream = CType(resources.GetObject("ImgLst.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImgLst.TransparentColor = System.Drawing.Color.Transparent
        Me.ImgLst.Images.SetKeyName(0, "!acad.png")
        Me.ImgLst.Images.SetKeyName(1, "!excel1.png")
        Me.ImgLst.Images.SetKeyName(2, "!excel2.png")
        Me.ImgLst.Images.SetKeyName(3, "!word1.png")
        Me.ImgLst.Images.SetKeyName(4, "!word2.png")
        '
        'TbrCpy
        '
        Me.TbrCpy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrCpy.Image = My.Resources.Resources.COPY_DK
        Me.TbrCpy.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrCpy.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrCpy.Name = "TbrCpy"
        Me.TbrCpy.Size = New System.Drawing.Size(23, 20)
        Me.TbrCpy.Tag = "COPY"
        Me.TbrCpy.Text = "Copy"
        '
        'TbrSav
        '
        Me.TbrSav.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrSav.Image = My.Resources.Resources.SAVE_DK
        Me.TbrSav.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrSav.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrSav.Name = "TbrSav"
        Me.TbrSav.Size = New System.Drawing.Size(23, 20)
        Me.TbrSav.Tag = "SAVE"
        Me.TbrSav.Text = "Save"
        '
        'TbrPrt
        '
        Me.TbrPrt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrPrt.Image = My.Resources.Resources.PRINT_DK
        Me.TbrPrt.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrPrt.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrPrt.Name = "TbrPrt"
        Me.TbrPrt.Size = New System.Drawing.Size(23, 20)
        Me.TbrPrt.Tag = "PRINT"
        Me.TbrPrt.Text = "Print"
        '
        'TbrTbl
        '
        Me.TbrTbl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrTbl.Image = My.Resources.Resources.CAD_DK
        Me.TbrTbl.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrTbl.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrTbl.Name = "TbrTbl"
        Me.TbrTbl.Size = New System.Drawing.Size(23, 20)
        Me.TbrTbl.Tag = "CAD"
        Me.TbrTbl.Text = "Send to CAD"
        '
        'TbrExl
        '
        Me.TbrExl.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrExl.Image = My.Resources.Resources.EXCEL_DK
        Me.TbrExl.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrExl.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrExl.Name = "TbrExl"
        Me.TbrExl.Size = New System.Drawing.Size(23, 20)
        Me.TbrExl.Tag = "EXCEL"
        Me.TbrExl.Text = "Send to Excel"
        '
        'TbrWrd
        '
        Me.TbrWrd.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TbrWrd.Image = My.Resources.Resources.WORD_DK
        Me.TbrWrd.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.TbrWrd.ImageTransparentColor = System.Drawing.Color.White
        Me.TbrWrd.Name = "TbrWrd"
        Me.TbrWrd.Size = New System.Drawing.Size(23, 20)
        Me.TbrWrd.Tag = "WORD"
        Me.TbrWrd.Text = "Send to Word"
        '
        'PriManager
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(688, 501)
        Me.Controls.Add(Me.FrmLyo)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(540, 250)
        Me.Name = "PriManager"
        Me.Padding = New System.Windows.Forms.Padding(6)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Linked Reference Manager"
        Me.DetFrm.ResumeLayout(False)
        Me.DetFrm.PerformLayout()
        CType(Me.DatGrd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TooBar.ResumeLayout(False)
        Me.TooBar.PerformLayout()
        CType(Me.LnkGrd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.BtnLyo.ResumeLayout(False)
        Me.BtnLyo.PerformLayout()
        Me.LnkLyo.ResumeLayout(False)
        Me.FrmLyo.ResumeLayout(False)
        Me.CtrLyo.ResumeLayout(False)
        Me.SplCon.Panel1.ResumeLayout(False)
        Me.SplCon.Panel2.ResumeLayout(False)
        Me.SplCon.ResumeLayout(False)
        Me.LnkFrm.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents DetFrm As System.Windows.Forms.GroupBox
    Friend WithEvents DatGrd As System.Windows.Forms.DataGridView
    Friend WithEvents TooBar As System.Windows.Forms.ToolStrip
    Friend WithEvents TbrCpy As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrSav As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrPrt As System.Windows.Forms.ToolStripButton
    Friend WithEvents SepOne As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TbrTbl As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrExl As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbrWrd As System.Windows.Forms.ToolStripButton
    Friend WithEvents LnkVal As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LnkGrd As System.Windows.Forms.DataGridView
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents OptRun As System.Windows.Forms.Button
    Public WithEvents OptDel As System.Windows.Forms.Button
    Public WithEvents OptUpd As System.Windows.Forms.Button
    Public WithEvents OptZom As System.Windows.Forms.Button
    Friend WithEvents LnkLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents CtrLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents ShoHlp As System.Windows.Forms.Button
    Friend WithEvents SplCon As System.Windows.Forms.SplitContainer
    Friend WithEvents LnkFrm As System.Windows.Forms.GroupBox
    Friend WithEvents ImgLst As System.Windows.Forms.ImageList
    Friend WithEvents ItmFld As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ItmVal As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
