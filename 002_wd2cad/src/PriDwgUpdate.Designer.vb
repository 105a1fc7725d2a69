<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PriDwgUpdate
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
        Me.StaStp = New System.Windows.Forms.Button()
        Me.UpdRes = New System.Windows.Forms.Button()
        Me.ResLst = New System.Windows.Forms.CheckedListBox()
        Me.AddFil = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.LstFrm = New System.Windows.Forms.GroupBox()
        Me.LstLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.IncSub = New System.Windows.Forms.CheckBox()
        Me.AddFol = New System.Windows.Forms.Button()
        Me.SrcLst = New System.Windows.Forms.ListBox()
        Me.AddClr = New System.Windows.Forms.Button()
        Me.AddLst = New System.Windows.Forms.Button()
        Me.AddSav = New System.Windows.Forms.Button()
        Me.ProLbl = New System.Windows.Forms.Label()
        Me.ComLbl = New System.Windows.Forms.Label()
        Me.PrcFrm = New System.Windows.Forms.GroupBox()
        Me.ProLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.ProBar = New System.Windows.Forms.ProgressBar()
        Me.ResFrm = New System.Windows.Forms.GroupBox()
        Me.ResLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.CpyClp = New System.Windows.Forms.Button()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.LstFrm.SuspendLayout()
        Me.LstLyo.SuspendLayout()
        Me.PrcFrm.SuspendLayout()
        Me.ProLyo.SuspendLayout()
        Me.ResFrm.SuspendLayout()
        Me.ResLyo.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'StaStp
        '
        Me.StaStp.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.StaStp.AutoSize = True
        Me.StaStp.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.StaStp.BackColor = System.Drawing.SystemColors.Control
        Me.StaStp.Cursor = System.Windows.Forms.Cursors.Default
        Me.StaStp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.StaStp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.StaStp.Location = New System.Drawing.Point(476, 5)
        Me.StaStp.Name = "StaStp"
        Me.StaStp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StaStp.Size = New System.Drawing.Size(76, 23)
        Me.StaStp.TabIndex = 9
        Me.StaStp.Text = "&Start Search"
        Me.StaStp.UseVisualStyleBackColor = True
        '
        'UpdRes
        '
        Me.UpdRes.AutoSize = True
        Me.UpdRes.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.UpdRes.BackColor = System.Drawing.SystemColors.Control
        Me.UpdRes.Cursor = System.Windows.Forms.Cursors.Default
        Me.UpdRes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UpdRes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.UpdRes.ForeColor = System.Drawing.SystemColors.ControlText
        Me.UpdRes.Location = New System.Drawing.Point(497, 2)
        Me.UpdRes.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.UpdRes.Name = "UpdRes"
        Me.UpdRes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.UpdRes.Size = New System.Drawing.Size(100, 23)
        Me.UpdRes.TabIndex = 1
        Me.UpdRes.Text = "Process Selected"
        Me.UpdRes.UseVisualStyleBackColor = True
        '
        'ResLst
        '
        Me.ResLst.BackColor = System.Drawing.SystemColors.Window
        Me.ResLst.Cursor = System.Windows.Forms.Cursors.Default
        Me.ResLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ResLst.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ResLst.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ResLst.Location = New System.Drawing.Point(3, 3)
        Me.ResLst.Name = "ResLst"
        Me.ResLst.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ResLyo.SetRowSpan(Me.ResLst, 3)
        Me.ResLst.Size = New System.Drawing.Size(488, 145)
        Me.ResLst.TabIndex = 7
        '
        'AddFil
        '
        Me.AddFil.AutoSize = True
        Me.AddFil.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.AddFil.BackColor = System.Drawing.SystemColors.Control
        Me.LstLyo.SetColumnSpan(Me.AddFil, 2)
        Me.AddFil.Cursor = System.Windows.Forms.Cursors.Default
        Me.AddFil.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AddFil.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.AddFil.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AddFil.Location = New System.Drawing.Point(475, 56)
        Me.AddFil.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.AddFil.Name = "AddFil"
        Me.AddFil.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AddFil.Size = New System.Drawing.Size(122, 23)
        Me.AddFil.TabIndex = 13
        Me.AddFil.Text = "Add &Files ..."
        Me.AddFil.UseVisualStyleBackColor = True
        '
        'ShoHlp
        '
        Me.ShoHlp.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ShoHlp.AutoSize = True
        Me.ShoHlp.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ShoHlp.BackColor = System.Drawing.SystemColors.Control
        Me.ShoHlp.Cursor = System.Windows.Forms.Cursors.Default
        Me.ShoHlp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ShoHlp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ShoHlp.Location = New System.Drawing.Point(558, 5)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShoHlp.Size = New System.Drawing.Size(39, 23)
        Me.ShoHlp.TabIndex = 4
        Me.ShoHlp.Text = "&Help"
        Me.ShoHlp.UseVisualStyleBackColor = True
        '
        'LstFrm
        '
        Me.LstFrm.AutoSize = True
        Me.LstFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.LstFrm.BackColor = System.Drawing.SystemColors.Control
        Me.LstFrm.Controls.Add(Me.LstLyo)
        Me.LstFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LstFrm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.LstFrm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LstFrm.Location = New System.Drawing.Point(3, 3)
        Me.LstFrm.Name = "LstFrm"
        Me.LstFrm.Padding = New System.Windows.Forms.Padding(6)
        Me.LstFrm.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LstFrm.Size = New System.Drawing.Size(612, 176)
        Me.LstFrm.TabIndex = 15
        Me.LstFrm.TabStop = False
        Me.LstFrm.Text = "Process List"
        '
        'LstLyo
        '
        Me.LstLyo.AutoSize = True
        Me.LstLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.LstLyo.ColumnCount = 3
        Me.LstLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.LstLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.LstLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.LstLyo.Controls.Add(Me.IncSub, 1, 4)
        Me.LstLyo.Controls.Add(Me.AddFol, 1, 3)
        Me.LstLyo.Controls.Add(Me.AddFil, 1, 2)
        Me.LstLyo.Controls.Add(Me.SrcLst, 0, 0)
        Me.LstLyo.Controls.Add(Me.AddClr, 1, 0)
        Me.LstLyo.Controls.Add(Me.AddLst, 1, 1)
        Me.LstLyo.Controls.Add(Me.AddSav, 2, 1)
        Me.LstLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LstLyo.Location = New System.Drawing.Point(6, 19)
        Me.LstLyo.Name = "LstLyo"
        Me.LstLyo.RowCount = 6
        Me.LstLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.LstLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.LstLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.LstLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.LstLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.LstLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.LstLyo.Size = New System.Drawing.Size(600, 151)
        Me.LstLyo.TabIndex = 17
        '
        'IncSub
        '
        Me.IncSub.AutoSize = True
        Me.IncSub.BackColor = System.Drawing.SystemColors.Control
        Me.LstLyo.SetColumnSpan(Me.IncSub, 2)
        Me.IncSub.Cursor = System.Windows.Forms.Cursors.Default
        Me.IncSub.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.IncSub.ForeColor = System.Drawing.SystemColors.ControlText
        Me.IncSub.Location = New System.Drawing.Point(475, 111)
        Me.IncSub.Name = "IncSub"
        Me.IncSub.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.IncSub.Size = New System.Drawing.Size(113, 17)
        Me.IncSub.TabIndex = 16
        Me.IncSub.Text = "Search S&ubfolders"
        Me.IncSub.UseVisualStyleBackColor = True
        '
        'AddFol
        '
        Me.AddFol.AutoSize = True
        Me.AddFol.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.AddFol.BackColor = System.Drawing.SystemColors.Control
        Me.LstLyo.SetColumnSpan(Me.AddFol, 2)
        Me.AddFol.Cursor = System.Windows.Forms.Cursors.Default
        Me.AddFol.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AddFol.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.AddFol.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AddFol.Location = New System.Drawing.Point(475, 83)
        Me.AddFol.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.AddFol.Name = "AddFol"
        Me.AddFol.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AddFol.Size = New System.Drawing.Size(122, 23)
        Me.AddFol.TabIndex = 14
        Me.AddFol.Text = "Add F&older ..."
        Me.AddFol.UseVisualStyleBackColor = True
        '
        'SrcLst
        '
        Me.SrcLst.BackColor = System.Drawing.SystemColors.Window
        Me.SrcLst.Cursor = System.Windows.Forms.Cursors.Default
        Me.SrcLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SrcLst.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.SrcLst.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SrcLst.Location = New System.Drawing.Point(3, 3)
        Me.SrcLst.Name = "SrcLst"
        Me.SrcLst.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LstLyo.SetRowSpan(Me.SrcLst, 6)
        Me.SrcLst.Size = New System.Drawing.Size(466, 145)
        Me.SrcLst.Sorted = True
        Me.SrcLst.TabIndex = 17
        '
        'AddClr
        '
        Me.AddClr.AutoSize = True
        Me.AddClr.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.AddClr.BackColor = System.Drawing.SystemColors.Control
        Me.LstLyo.SetColumnSpan(Me.AddClr, 2)
        Me.AddClr.Cursor = System.Windows.Forms.Cursors.Default
        Me.AddClr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AddClr.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.AddClr.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AddClr.Location = New System.Drawing.Point(475, 2)
        Me.AddClr.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.AddClr.Name = "AddClr"
        Me.AddClr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AddClr.Size = New System.Drawing.Size(122, 23)
        Me.AddClr.TabIndex = 15
        Me.AddClr.Text = "&Clear"
        Me.AddClr.UseVisualStyleBackColor = True
        '
        'AddLst
        '
        Me.AddLst.AutoSize = True
        Me.AddLst.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.AddLst.BackColor = System.Drawing.SystemColors.Control
        Me.AddLst.Cursor = System.Windows.Forms.Cursors.Default
        Me.AddLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AddLst.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.AddLst.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AddLst.Location = New System.Drawing.Point(475, 29)
        Me.AddLst.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.AddLst.Name = "AddLst"
        Me.AddLst.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AddLst.Size = New System.Drawing.Size(55, 23)
        Me.AddLst.TabIndex = 6
        Me.AddLst.Text = "Add &List"
        Me.AddLst.UseVisualStyleBackColor = True
        '
        'AddSav
        '
        Me.AddSav.AutoSize = True
        Me.AddSav.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.AddSav.BackColor = System.Drawing.SystemColors.Control
        Me.AddSav.Cursor = System.Windows.Forms.Cursors.Default
        Me.AddSav.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AddSav.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.AddSav.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AddSav.Location = New System.Drawing.Point(536, 29)
        Me.AddSav.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.AddSav.Name = "AddSav"
        Me.AddSav.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AddSav.Size = New System.Drawing.Size(61, 23)
        Me.AddSav.TabIndex = 5
        Me.AddSav.Text = "&Save List"
        Me.AddSav.UseVisualStyleBackColor = True
        '
        'ProLbl
        '
        Me.ProLbl.AutoSize = True
        Me.ProLbl.BackColor = System.Drawing.SystemColors.Control
        Me.ProLbl.Cursor = System.Windows.Forms.Cursors.Default
        Me.ProLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ProLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ProLbl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ProLbl.Location = New System.Drawing.Point(3, 0)
        Me.ProLbl.Name = "ProLbl"
        Me.ProLbl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ProLbl.Size = New System.Drawing.Size(21, 34)
        Me.ProLbl.TabIndex = 10
        Me.ProLbl.Text = "0%"
        Me.ProLbl.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ComLbl
        '
        Me.ComLbl.AutoSize = True
        Me.ComLbl.BackColor = System.Drawing.SystemColors.Control
        Me.ComLbl.Cursor = System.Windows.Forms.Cursors.Default
        Me.ComLbl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ComLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ComLbl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ComLbl.Location = New System.Drawing.Point(419, 0)
        Me.ComLbl.Name = "ComLbl"
        Me.ComLbl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ComLbl.Size = New System.Drawing.Size(51, 34)
        Me.ComLbl.TabIndex = 3
        Me.ComLbl.Text = "Complete"
        Me.ComLbl.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PrcFrm
        '
        Me.PrcFrm.AutoSize = True
        Me.PrcFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PrcFrm.BackColor = System.Drawing.SystemColors.Control
        Me.PrcFrm.Controls.Add(Me.ProLyo)
        Me.PrcFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrcFrm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.PrcFrm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PrcFrm.Location = New System.Drawing.Point(3, 185)
        Me.PrcFrm.Name = "PrcFrm"
        Me.PrcFrm.Padding = New System.Windows.Forms.Padding(6)
        Me.PrcFrm.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PrcFrm.Size = New System.Drawing.Size(612, 59)
        Me.PrcFrm.TabIndex = 14
        Me.PrcFrm.TabStop = False
        Me.PrcFrm.Text = "Processing"
        '
        'ProLyo
        '
        Me.ProLyo.AutoSize = True
        Me.ProLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ProLyo.ColumnCount = 5
        Me.ProLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.ProLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ProLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.ProLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.ProLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.ProLyo.Controls.Add(Me.ShoHlp, 4, 0)
        Me.ProLyo.Controls.Add(Me.StaStp, 3, 0)
        Me.ProLyo.Controls.Add(Me.ProBar, 1, 0)
        Me.ProLyo.Controls.Add(Me.ProLbl, 0, 0)
        Me.ProLyo.Controls.Add(Me.ComLbl, 2, 0)
        Me.ProLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ProLyo.Location = New System.Drawing.Point(6, 19)
        Me.ProLyo.Name = "ProLyo"
        Me.ProLyo.RowCount = 1
        Me.ProLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ProLyo.Size = New System.Drawing.Size(600, 34)
        Me.ProLyo.TabIndex = 17
        '
        'ProBar
        '
        Me.ProBar.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProBar.Location = New System.Drawing.Point(30, 11)
        Me.ProBar.Name = "ProBar"
        Me.ProBar.Size = New System.Drawing.Size(383, 12)
        Me.ProBar.TabIndex = 11
        '
        'ResFrm
        '
        Me.ResFrm.AutoSize = True
        Me.ResFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ResFrm.BackColor = System.Drawing.SystemColors.Control
        Me.ResFrm.Controls.Add(Me.ResLyo)
        Me.ResFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ResFrm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ResFrm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ResFrm.Location = New System.Drawing.Point(3, 250)
        Me.ResFrm.Name = "ResFrm"
        Me.ResFrm.Padding = New System.Windows.Forms.Padding(6)
        Me.ResFrm.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ResFrm.Size = New System.Drawing.Size(612, 176)
        Me.ResFrm.TabIndex = 13
        Me.ResFrm.TabStop = False
        Me.ResFrm.Text = "Results List"
        '
        'ResLyo
        '
        Me.ResLyo.AutoSize = True
        Me.ResLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ResLyo.ColumnCount = 2
        Me.ResLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ResLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.ResLyo.Controls.Add(Me.ResLst, 0, 0)
        Me.ResLyo.Controls.Add(Me.UpdRes, 1, 0)
        Me.ResLyo.Controls.Add(Me.CpyClp, 1, 1)
        Me.ResLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ResLyo.Location = New System.Drawing.Point(6, 19)
        Me.ResLyo.Name = "ResLyo"
        Me.ResLyo.RowCount = 3
        Me.ResLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ResLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ResLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ResLyo.Size = New System.Drawing.Size(600, 151)
        Me.ResLyo.TabIndex = 17
        '
        'CpyClp
        '
        Me.CpyClp.AutoSize = True
        Me.CpyClp.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.CpyClp.BackColor = System.Drawing.SystemColors.Control
        Me.CpyClp.Cursor = System.Windows.Forms.Cursors.Default
        Me.CpyClp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CpyClp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.CpyClp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CpyClp.Location = New System.Drawing.Point(497, 29)
        Me.CpyClp.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.CpyClp.Name = "CpyClp"
        Me.CpyClp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CpyClp.Size = New System.Drawing.Size(100, 23)
        Me.CpyClp.TabIndex = 2
        Me.CpyClp.Text = "Copy to Clipboard"
        Me.CpyClp.UseVisualStyleBackColor = True
        '
        'FrmLyo
        '
        Me.FrmLyo.AutoSize = True
        Me.FrmLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.ResFrm, 0, 2)
        Me.FrmLyo.Controls.Add(Me.LstFrm, 0, 0)
        Me.FrmLyo.Controls.Add(Me.PrcFrm, 0, 1)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 3
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 65.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.FrmLyo.Size = New System.Drawing.Size(618, 429)
        Me.FrmLyo.TabIndex = 16
        '
        'PriDwgUpdate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(624, 435)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(420, 465)
        Me.Name = "PriDwgUpdate"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Drawing Update"
        Me.LstFrm.ResumeLayout(False)
        Me.LstFrm.PerformLayout()
        Me.LstLyo.ResumeLayout(False)
        Me.LstLyo.PerformLayout()
        Me.PrcFrm.ResumeLayout(False)
        Me.PrcFrm.PerformLayout()
        Me.ProLyo.ResumeLayout(False)
        Me.ProLyo.PerformLayout()
        Me.ResFrm.ResumeLayout(False)
        Me.ResFrm.PerformLayout()
        Me.ResLyo.ResumeLayout(False)
        Me.ResLyo.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents StaStp As System.Windows.Forms.Button
    Public WithEvents UpdRes As System.Windows.Forms.Button
    Public WithEvents ResLst As System.Windows.Forms.CheckedListBox
    Public WithEvents AddFil As System.Windows.Forms.Button
    Public WithEvents ShoHlp As System.Windows.Forms.Button
    Public WithEvents LstFrm As System.Windows.Forms.GroupBox
    Public WithEvents AddFol As System.Windows.Forms.Button
    Public WithEvents AddClr As System.Windows.Forms.Button
    Public WithEvents IncSub As System.Windows.Forms.CheckBox
    Public WithEvents SrcLst As System.Windows.Forms.ListBox
    Public WithEvents AddSav As System.Windows.Forms.Button
    Public WithEvents AddLst As System.Windows.Forms.Button
    Public WithEvents ProLbl As System.Windows.Forms.Label
    Public WithEvents ComLbl As System.Windows.Forms.Label
    Public WithEvents PrcFrm As System.Windows.Forms.GroupBox
    Public WithEvents ResFrm As System.Windows.Forms.GroupBox
    Public WithEvents CpyClp As System.Windows.Forms.Button
    Friend WithEvents ProBar As System.Windows.Forms.ProgressBar
    Friend WithEvents ResLyo As TableLayoutPanel
    Friend WithEvents FrmLyo As TableLayoutPanel
    Friend WithEvents ProLyo As TableLayoutPanel
    Friend WithEvents LstLyo As TableLayoutPanel
End Class
