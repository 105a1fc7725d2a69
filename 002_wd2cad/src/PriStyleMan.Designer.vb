<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PriStyleMan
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
        Me.Label28 = New System.Windows.Forms.Label()
        Me.InsLay = New System.Windows.Forms.TextBox()
        Me.StyFrm = New System.Windows.Forms.GroupBox()
        Me.StyLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.StyLst = New System.Windows.Forms.ListBox()
        Me.StySaveExt = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.StyKillExt = New System.Windows.Forms.Button()
        Me.LaySel = New System.Windows.Forms.Button()
        Me.ColFrm = New System.Windows.Forms.GroupBox()
        Me.ColLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.WrpGapPik = New System.Windows.Forms.Button()
        Me.WrpCol = New System.Windows.Forms.CheckBox()
        Me.WrpHgtPik = New System.Windows.Forms.Button()
        Me.WrpGap = New System.Windows.Forms.TextBox()
        Me.WrapDistLbl = New System.Windows.Forms.Label()
        Me.WrpHgt = New System.Windows.Forms.TextBox()
        Me.WrapGapLbl = New System.Windows.Forms.Label()
        Me.PrmFrm = New System.Windows.Forms.GroupBox()
        Me.PrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ImgPik = New System.Windows.Forms.Button()
        Me.ImgInd = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PagPik = New System.Windows.Forms.Button()
        Me.TabScl = New System.Windows.Forms.TextBox()
        Me.LinSpc = New System.Windows.Forms.TextBox()
        Me.OvrSiz = New System.Windows.Forms.TextBox()
        Me.PagWid = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ColScl = New System.Windows.Forms.TextBox()
        Me.WrdFnt = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.ImgScl = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.OvrFnt = New System.Windows.Forms.ComboBox()
        Me.OvrFrm = New System.Windows.Forms.GroupBox()
        Me.OvrLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.StyFrm.SuspendLayout()
        Me.StyLyo.SuspendLayout()
        Me.ColFrm.SuspendLayout()
        Me.ColLyo.SuspendLayout()
        Me.PrmFrm.SuspendLayout()
        Me.PrmLyo.SuspendLayout()
        Me.OvrFrm.SuspendLayout()
        Me.OvrLyo.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label28
        '
        Me.Label28.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label28.AutoSize = True
        Me.Label28.BackColor = System.Drawing.SystemColors.Control
        Me.Label28.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label28.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label28.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label28.Location = New System.Drawing.Point(3, 8)
        Me.Label28.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label28.Name = "Label28"
        Me.Label28.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label28.Size = New System.Drawing.Size(36, 13)
        Me.Label28.TabIndex = 0
        Me.Label28.Text = "Layer:"
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'InsLay
        '
        Me.InsLay.AcceptsReturn = True
        Me.InsLay.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.InsLay.BackColor = System.Drawing.SystemColors.Window
        Me.InsLay.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.InsLay.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.InsLay.ForeColor = System.Drawing.SystemColors.WindowText
        Me.InsLay.Location = New System.Drawing.Point(42, 4)
        Me.InsLay.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.InsLay.MaxLength = 0
        Me.InsLay.Name = "InsLay"
        Me.InsLay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.InsLay.Size = New System.Drawing.Size(93, 20)
        Me.InsLay.TabIndex = 0
        '
        'StyFrm
        '
        Me.StyFrm.AutoSize = True
        Me.StyFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.StyFrm.BackColor = System.Drawing.SystemColors.Control
        Me.StyFrm.Controls.Add(Me.StyLyo)
        Me.StyFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StyFrm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.StyFrm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.StyFrm.Location = New System.Drawing.Point(3, 3)
        Me.StyFrm.Name = "StyFrm"
        Me.StyFrm.Padding = New System.Windows.Forms.Padding(6)
        Me.StyFrm.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FrmLyo.SetRowSpan(Me.StyFrm, 4)
        Me.StyFrm.Size = New System.Drawing.Size(133, 155)
        Me.StyFrm.TabIndex = 0
        Me.StyFrm.TabStop = False
        Me.StyFrm.Text = "Styles"
        '
        'StyLyo
        '
        Me.StyLyo.AutoSize = True
        Me.StyLyo.ColumnCount = 3
        Me.StyLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.StyLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.StyLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.StyLyo.Controls.Add(Me.StyLst, 0, 0)
        Me.StyLyo.Controls.Add(Me.StySaveExt, 0, 1)
        Me.StyLyo.Controls.Add(Me.ShoHlp, 2, 1)
        Me.StyLyo.Controls.Add(Me.StyKillExt, 1, 1)
        Me.StyLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StyLyo.Location = New System.Drawing.Point(6, 19)
        Me.StyLyo.Name = "StyLyo"
        Me.StyLyo.RowCount = 2
        Me.StyLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.StyLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.StyLyo.Size = New System.Drawing.Size(121, 130)
        Me.StyLyo.TabIndex = 5
        '
        'StyLst
        '
        Me.StyLst.BackColor = System.Drawing.SystemColors.Window
        Me.StyLyo.SetColumnSpan(Me.StyLst, 3)
        Me.StyLst.Cursor = System.Windows.Forms.Cursors.Default
        Me.StyLst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StyLst.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.StyLst.ForeColor = System.Drawing.SystemColors.WindowText
        Me.StyLst.Location = New System.Drawing.Point(3, 3)
        Me.StyLst.Name = "StyLst"
        Me.StyLst.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StyLst.Size = New System.Drawing.Size(115, 95)
        Me.StyLst.Sorted = True
        Me.StyLst.TabIndex = 0
        Me.StyLst.Tag = ""
        '
        'StySaveExt
        '
        Me.StySaveExt.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.StySaveExt.AutoSize = True
        Me.StySaveExt.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.StySaveExt.BackColor = System.Drawing.SystemColors.Control
        Me.StySaveExt.Cursor = System.Windows.Forms.Cursors.Default
        Me.StySaveExt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.StySaveExt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.StySaveExt.Location = New System.Drawing.Point(3, 104)
        Me.StySaveExt.Name = "StySaveExt"
        Me.StySaveExt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StySaveExt.Size = New System.Drawing.Size(34, 23)
        Me.StySaveExt.TabIndex = 1
        Me.StySaveExt.Text = "Save ..."
        Me.StySaveExt.UseVisualStyleBackColor = True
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
        Me.ShoHlp.Location = New System.Drawing.Point(83, 104)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShoHlp.Size = New System.Drawing.Size(35, 23)
        Me.ShoHlp.TabIndex = 3
        Me.ShoHlp.Text = "Help"
        Me.ShoHlp.UseVisualStyleBackColor = True
        '
        'StyKillExt
        '
        Me.StyKillExt.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.StyKillExt.AutoSize = True
        Me.StyKillExt.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.StyKillExt.BackColor = System.Drawing.SystemColors.Control
        Me.StyKillExt.Cursor = System.Windows.Forms.Cursors.Default
        Me.StyKillExt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.StyKillExt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.StyKillExt.Location = New System.Drawing.Point(43, 104)
        Me.StyKillExt.Name = "StyKillExt"
        Me.StyKillExt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StyKillExt.Size = New System.Drawing.Size(34, 23)
        Me.StyKillExt.TabIndex = 2
        Me.StyKillExt.Text = "Delete"
        Me.StyKillExt.UseVisualStyleBackColor = True
        '
        'LaySel
        '
        Me.LaySel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LaySel.AutoSize = True
        Me.LaySel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.LaySel.BackColor = System.Drawing.SystemColors.Control
        Me.LaySel.Cursor = System.Windows.Forms.Cursors.Default
        Me.LaySel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.LaySel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LaySel.Location = New System.Drawing.Point(141, 3)
        Me.LaySel.Name = "LaySel"
        Me.LaySel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LaySel.Size = New System.Drawing.Size(59, 23)
        Me.LaySel.TabIndex = 99
        Me.LaySel.TabStop = False
        Me.LaySel.Text = "Select ..."
        Me.LaySel.UseVisualStyleBackColor = True
        '
        'ColFrm
        '
        Me.ColFrm.AutoSize = True
        Me.ColFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ColFrm.BackColor = System.Drawing.SystemColors.Control
        Me.ColFrm.Controls.Add(Me.ColLyo)
        Me.ColFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ColFrm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ColFrm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ColFrm.Location = New System.Drawing.Point(142, 320)
        Me.ColFrm.Name = "ColFrm"
        Me.ColFrm.Padding = New System.Windows.Forms.Padding(6)
        Me.ColFrm.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ColFrm.Size = New System.Drawing.Size(215, 106)
        Me.ColFrm.TabIndex = 3
        Me.ColFrm.TabStop = False
        Me.ColFrm.Text = "Column Wrapping"
        '
        'ColLyo
        '
        Me.ColLyo.AutoSize = True
        Me.ColLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ColLyo.ColumnCount = 3
        Me.ColLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.ColLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ColLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.ColLyo.Controls.Add(Me.WrpGapPik, 2, 2)
        Me.ColLyo.Controls.Add(Me.WrpCol, 0, 0)
        Me.ColLyo.Controls.Add(Me.WrpHgtPik, 2, 1)
        Me.ColLyo.Controls.Add(Me.WrpGap, 1, 2)
        Me.ColLyo.Controls.Add(Me.WrapDistLbl, 0, 1)
        Me.ColLyo.Controls.Add(Me.WrpHgt, 1, 1)
        Me.ColLyo.Controls.Add(Me.WrapGapLbl, 0, 2)
        Me.ColLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ColLyo.Location = New System.Drawing.Point(6, 19)
        Me.ColLyo.Name = "ColLyo"
        Me.ColLyo.RowCount = 3
        Me.ColLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ColLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ColLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.ColLyo.Size = New System.Drawing.Size(203, 81)
        Me.ColLyo.TabIndex = 7
        '
        'WrpGapPik
        '
        Me.WrpGapPik.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WrpGapPik.AutoSize = True
        Me.WrpGapPik.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.WrpGapPik.BackColor = System.Drawing.SystemColors.Control
        Me.WrpGapPik.Cursor = System.Windows.Forms.Cursors.Default
        Me.WrpGapPik.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.WrpGapPik.ForeColor = System.Drawing.SystemColors.ControlText
        Me.WrpGapPik.Location = New System.Drawing.Point(153, 55)
        Me.WrpGapPik.Name = "WrpGapPik"
        Me.WrpGapPik.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.WrpGapPik.Size = New System.Drawing.Size(47, 23)
        Me.WrpGapPik.TabIndex = 99
        Me.WrpGapPik.TabStop = False
        Me.WrpGapPik.Text = "Pick <"
        Me.WrpGapPik.UseVisualStyleBackColor = True
        '
        'WrpCol
        '
        Me.WrpCol.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.WrpCol.AutoSize = True
        Me.WrpCol.BackColor = System.Drawing.SystemColors.Control
        Me.ColLyo.SetColumnSpan(Me.WrpCol, 2)
        Me.WrpCol.Cursor = System.Windows.Forms.Cursors.Default
        Me.WrpCol.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.WrpCol.ForeColor = System.Drawing.SystemColors.ControlText
        Me.WrpCol.Location = New System.Drawing.Point(3, 3)
        Me.WrpCol.Name = "WrpCol"
        Me.WrpCol.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.WrpCol.Size = New System.Drawing.Size(65, 17)
        Me.WrpCol.TabIndex = 0
        Me.WrpCol.Text = "Enabled"
        Me.WrpCol.UseVisualStyleBackColor = True
        '
        'WrpHgtPik
        '
        Me.WrpHgtPik.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WrpHgtPik.AutoSize = True
        Me.WrpHgtPik.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.WrpHgtPik.BackColor = System.Drawing.SystemColors.Control
        Me.WrpHgtPik.Cursor = System.Windows.Forms.Cursors.Default
        Me.WrpHgtPik.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.WrpHgtPik.ForeColor = System.Drawing.SystemColors.ControlText
        Me.WrpHgtPik.Location = New System.Drawing.Point(153, 26)
        Me.WrpHgtPik.Name = "WrpHgtPik"
        Me.WrpHgtPik.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.WrpHgtPik.Size = New System.Drawing.Size(47, 23)
        Me.WrpHgtPik.TabIndex = 99
        Me.WrpHgtPik.TabStop = False
        Me.WrpHgtPik.Text = "Pick <"
        Me.WrpHgtPik.UseVisualStyleBackColor = True
        '
        'WrpGap
        '
        Me.WrpGap.AcceptsReturn = True
        Me.WrpGap.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WrpGap.BackColor = System.Drawing.SystemColors.Window
        Me.WrpGap.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.WrpGap.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.WrpGap.ForeColor = System.Drawing.SystemColors.WindowText
        Me.WrpGap.Location = New System.Drawing.Point(47, 56)
        Me.WrpGap.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.WrpGap.MaxLength = 0
        Me.WrpGap.Name = "WrpGap"
        Me.WrpGap.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.WrpGap.Size = New System.Drawing.Size(100, 20)
        Me.WrpGap.TabIndex = 2
        Me.WrpGap.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'WrapDistLbl
        '
        Me.WrapDistLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.WrapDistLbl.AutoSize = True
        Me.WrapDistLbl.BackColor = System.Drawing.SystemColors.Control
        Me.WrapDistLbl.Cursor = System.Windows.Forms.Cursors.Default
        Me.WrapDistLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.WrapDistLbl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.WrapDistLbl.Location = New System.Drawing.Point(3, 31)
        Me.WrapDistLbl.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.WrapDistLbl.Name = "WrapDistLbl"
        Me.WrapDistLbl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.WrapDistLbl.Size = New System.Drawing.Size(41, 13)
        Me.WrapDistLbl.TabIndex = 103
        Me.WrapDistLbl.Text = "Height:"
        Me.WrapDistLbl.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'WrpHgt
        '
        Me.WrpHgt.AcceptsReturn = True
        Me.WrpHgt.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WrpHgt.BackColor = System.Drawing.SystemColors.Window
        Me.WrpHgt.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.WrpHgt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.WrpHgt.ForeColor = System.Drawing.SystemColors.WindowText
        Me.WrpHgt.Location = New System.Drawing.Point(47, 27)
        Me.WrpHgt.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.WrpHgt.MaxLength = 0
        Me.WrpHgt.Name = "WrpHgt"
        Me.WrpHgt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.WrpHgt.Size = New System.Drawing.Size(100, 20)
        Me.WrpHgt.TabIndex = 1
        Me.WrpHgt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'WrapGapLbl
        '
        Me.WrapGapLbl.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.WrapGapLbl.AutoSize = True
        Me.WrapGapLbl.BackColor = System.Drawing.SystemColors.Control
        Me.WrapGapLbl.Cursor = System.Windows.Forms.Cursors.Default
        Me.WrapGapLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.WrapGapLbl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.WrapGapLbl.Location = New System.Drawing.Point(14, 60)
        Me.WrapGapLbl.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.WrapGapLbl.Name = "WrapGapLbl"
        Me.WrapGapLbl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.WrapGapLbl.Size = New System.Drawing.Size(30, 13)
        Me.WrapGapLbl.TabIndex = 104
        Me.WrapGapLbl.Text = "Gap:"
        Me.WrapGapLbl.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'PrmFrm
        '
        Me.PrmFrm.AutoSize = True
        Me.PrmFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PrmFrm.BackColor = System.Drawing.SystemColors.Control
        Me.PrmFrm.Controls.Add(Me.PrmLyo)
        Me.PrmFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmFrm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.PrmFrm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PrmFrm.Location = New System.Drawing.Point(142, 3)
        Me.PrmFrm.Name = "PrmFrm"
        Me.PrmFrm.Padding = New System.Windows.Forms.Padding(6)
        Me.PrmFrm.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PrmFrm.Size = New System.Drawing.Size(215, 227)
        Me.PrmFrm.TabIndex = 1
        Me.PrmFrm.TabStop = False
        Me.PrmFrm.Text = "Parameters"
        '
        'PrmLyo
        '
        Me.PrmLyo.AutoSize = True
        Me.PrmLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PrmLyo.ColumnCount = 3
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.PrmLyo.Controls.Add(Me.Label7, 0, 7)
        Me.PrmLyo.Controls.Add(Me.ImgPik, 2, 4)
        Me.PrmLyo.Controls.Add(Me.ImgInd, 1, 4)
        Me.PrmLyo.Controls.Add(Me.Label3, 0, 4)
        Me.PrmLyo.Controls.Add(Me.Label2, 0, 6)
        Me.PrmLyo.Controls.Add(Me.PagPik, 2, 1)
        Me.PrmLyo.Controls.Add(Me.TabScl, 1, 3)
        Me.PrmLyo.Controls.Add(Me.LinSpc, 1, 2)
        Me.PrmLyo.Controls.Add(Me.OvrSiz, 1, 0)
        Me.PrmLyo.Controls.Add(Me.PagWid, 1, 1)
        Me.PrmLyo.Controls.Add(Me.Label4, 0, 0)
        Me.PrmLyo.Controls.Add(Me.Label1, 0, 1)
        Me.PrmLyo.Controls.Add(Me.Label5, 0, 2)
        Me.PrmLyo.Controls.Add(Me.Label6, 0, 3)
        Me.PrmLyo.Controls.Add(Me.ColScl, 1, 6)
        Me.PrmLyo.Controls.Add(Me.WrdFnt, 1, 7)
        Me.PrmLyo.Controls.Add(Me.Label8, 0, 5)
        Me.PrmLyo.Controls.Add(Me.ImgScl, 1, 5)
        Me.PrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmLyo.Location = New System.Drawing.Point(6, 19)
        Me.PrmLyo.Name = "PrmLyo"
        Me.PrmLyo.RowCount = 8
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.PrmLyo.Size = New System.Drawing.Size(203, 202)
        Me.PrmLyo.TabIndex = 5
        '
        'Label7
        '
        Me.Label7.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(13, 183)
        Me.Label7.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(65, 13)
        Me.Label7.TabIndex = 104
        Me.Label7.Text = "Word Fonts:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ImgPik
        '
        Me.ImgPik.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ImgPik.AutoSize = True
        Me.ImgPik.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ImgPik.BackColor = System.Drawing.SystemColors.Control
        Me.ImgPik.Cursor = System.Windows.Forms.Cursors.Default
        Me.ImgPik.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ImgPik.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ImgPik.Location = New System.Drawing.Point(153, 104)
        Me.ImgPik.Name = "ImgPik"
        Me.ImgPik.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ImgPik.Size = New System.Drawing.Size(47, 23)
        Me.ImgPik.TabIndex = 99
        Me.ImgPik.TabStop = False
        Me.ImgPik.Text = "Pick <"
        Me.ImgPik.UseVisualStyleBackColor = True
        '
        'ImgInd
        '
        Me.ImgInd.AcceptsReturn = True
        Me.ImgInd.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ImgInd.BackColor = System.Drawing.SystemColors.Window
        Me.ImgInd.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ImgInd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ImgInd.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ImgInd.Location = New System.Drawing.Point(81, 105)
        Me.ImgInd.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ImgInd.MaxLength = 0
        Me.ImgInd.Name = "ImgInd"
        Me.ImgInd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ImgInd.Size = New System.Drawing.Size(66, 20)
        Me.ImgInd.TabIndex = 4
        Me.ImgInd.Text = "0.0"
        Me.ImgInd.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label3
        '
        Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(6, 109)
        Me.Label3.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(72, 13)
        Me.Label3.TabIndex = 103
        Me.Label3.Text = "Image Indent:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(3, 159)
        Me.Label2.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(75, 13)
        Me.Label2.TabIndex = 100
        Me.Label2.Text = "Column Scale:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PagPik
        '
        Me.PagPik.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PagPik.AutoSize = True
        Me.PagPik.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PagPik.BackColor = System.Drawing.SystemColors.Control
        Me.PagPik.Cursor = System.Windows.Forms.Cursors.Default
        Me.PagPik.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.PagPik.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PagPik.Location = New System.Drawing.Point(153, 27)
        Me.PagPik.Name = "PagPik"
        Me.PagPik.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PagPik.Size = New System.Drawing.Size(47, 23)
        Me.PagPik.TabIndex = 99
        Me.PagPik.TabStop = False
        Me.PagPik.Text = "Pick <"
        Me.PagPik.UseVisualStyleBackColor = True
        '
        'TabScl
        '
        Me.TabScl.AcceptsReturn = True
        Me.TabScl.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabScl.BackColor = System.Drawing.SystemColors.Window
        Me.TabScl.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TabScl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.TabScl.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TabScl.Location = New System.Drawing.Point(81, 79)
        Me.TabScl.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.TabScl.MaxLength = 0
        Me.TabScl.Name = "TabScl"
        Me.TabScl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TabScl.Size = New System.Drawing.Size(66, 20)
        Me.TabScl.TabIndex = 3
        Me.TabScl.Text = "1.5"
        Me.TabScl.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LinSpc
        '
        Me.LinSpc.AcceptsReturn = True
        Me.LinSpc.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LinSpc.BackColor = System.Drawing.SystemColors.Window
        Me.LinSpc.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.LinSpc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.LinSpc.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LinSpc.Location = New System.Drawing.Point(81, 55)
        Me.LinSpc.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.LinSpc.MaxLength = 0
        Me.LinSpc.Name = "LinSpc"
        Me.LinSpc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LinSpc.Size = New System.Drawing.Size(66, 20)
        Me.LinSpc.TabIndex = 2
        Me.LinSpc.Text = "4.75"
        Me.LinSpc.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'OvrSiz
        '
        Me.OvrSiz.AcceptsReturn = True
        Me.OvrSiz.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OvrSiz.BackColor = System.Drawing.SystemColors.Window
        Me.OvrSiz.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.OvrSiz.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.OvrSiz.ForeColor = System.Drawing.SystemColors.WindowText
        Me.OvrSiz.Location = New System.Drawing.Point(81, 2)
        Me.OvrSiz.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.OvrSiz.MaxLength = 0
        Me.OvrSiz.Name = "OvrSiz"
        Me.OvrSiz.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OvrSiz.Size = New System.Drawing.Size(66, 20)
        Me.OvrSiz.TabIndex = 0
        Me.OvrSiz.Text = "8.0"
        Me.OvrSiz.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'PagWid
        '
        Me.PagWid.AcceptsReturn = True
        Me.PagWid.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PagWid.BackColor = System.Drawing.SystemColors.Window
        Me.PagWid.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.PagWid.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.PagWid.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PagWid.Location = New System.Drawing.Point(81, 28)
        Me.PagWid.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.PagWid.MaxLength = 0
        Me.PagWid.Name = "PagWid"
        Me.PagWid.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PagWid.Size = New System.Drawing.Size(66, 20)
        Me.PagWid.TabIndex = 1
        Me.PagWid.Text = "500.0"
        Me.PagWid.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label4
        '
        Me.Label4.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(24, 5)
        Me.Label4.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(54, 13)
        Me.Label4.TabIndex = 25
        Me.Label4.Text = "Text Size:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(12, 32)
        Me.Label1.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(66, 13)
        Me.Label1.TabIndex = 34
        Me.Label1.Text = "Page Width:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(6, 58)
        Me.Label5.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(72, 13)
        Me.Label5.TabIndex = 37
        Me.Label5.Text = "Line Spacing:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label6
        '
        Me.Label6.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(19, 82)
        Me.Label6.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(59, 13)
        Me.Label6.TabIndex = 39
        Me.Label6.Text = "Tab Scale:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ColScl
        '
        Me.ColScl.AcceptsReturn = True
        Me.ColScl.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ColScl.BackColor = System.Drawing.SystemColors.Window
        Me.ColScl.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ColScl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ColScl.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ColScl.Location = New System.Drawing.Point(81, 156)
        Me.ColScl.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ColScl.MaxLength = 0
        Me.ColScl.Name = "ColScl"
        Me.ColScl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ColScl.Size = New System.Drawing.Size(66, 20)
        Me.ColScl.TabIndex = 6
        Me.ColScl.Text = "0.0"
        Me.ColScl.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'WrdFnt
        '
        Me.WrdFnt.AcceptsReturn = True
        Me.WrdFnt.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WrdFnt.BackColor = System.Drawing.SystemColors.Window
        Me.WrdFnt.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.WrdFnt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.WrdFnt.ForeColor = System.Drawing.SystemColors.WindowText
        Me.WrdFnt.Location = New System.Drawing.Point(81, 180)
        Me.WrdFnt.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.WrdFnt.MaxLength = 0
        Me.WrdFnt.Name = "WrdFnt"
        Me.WrdFnt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.WrdFnt.Size = New System.Drawing.Size(66, 20)
        Me.WrdFnt.TabIndex = 7
        Me.WrdFnt.Text = "0.0"
        Me.WrdFnt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label8
        '
        Me.Label8.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(9, 135)
        Me.Label8.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(69, 13)
        Me.Label8.TabIndex = 106
        Me.Label8.Text = "Image Scale:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ImgScl
        '
        Me.ImgScl.AcceptsReturn = True
        Me.ImgScl.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ImgScl.BackColor = System.Drawing.SystemColors.Window
        Me.ImgScl.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ImgScl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ImgScl.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ImgScl.Location = New System.Drawing.Point(81, 132)
        Me.ImgScl.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ImgScl.MaxLength = 0
        Me.ImgScl.Name = "ImgScl"
        Me.ImgScl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ImgScl.Size = New System.Drawing.Size(66, 20)
        Me.ImgScl.TabIndex = 5
        Me.ImgScl.Text = "0.0"
        Me.ImgScl.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label17
        '
        Me.Label17.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label17.AutoSize = True
        Me.Label17.BackColor = System.Drawing.SystemColors.Control
        Me.Label17.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label17.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label17.Location = New System.Drawing.Point(6, 34)
        Me.Label17.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label17.Size = New System.Drawing.Size(33, 13)
        Me.Label17.TabIndex = 22
        Me.Label17.Text = "Style:"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'OvrFnt
        '
        Me.OvrFnt.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OvrFnt.BackColor = System.Drawing.SystemColors.Window
        Me.OvrFnt.Cursor = System.Windows.Forms.Cursors.Default
        Me.OvrFnt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.OvrFnt.ForeColor = System.Drawing.SystemColors.WindowText
        Me.OvrFnt.Location = New System.Drawing.Point(42, 31)
        Me.OvrFnt.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.OvrFnt.Name = "OvrFnt"
        Me.OvrFnt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OvrFnt.Size = New System.Drawing.Size(93, 21)
        Me.OvrFnt.TabIndex = 1
        '
        'OvrFrm
        '
        Me.OvrFrm.AutoSize = True
        Me.OvrFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.OvrFrm.BackColor = System.Drawing.SystemColors.Control
        Me.OvrFrm.Controls.Add(Me.OvrLyo)
        Me.OvrFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OvrFrm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.OvrFrm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OvrFrm.Location = New System.Drawing.Point(142, 236)
        Me.OvrFrm.Name = "OvrFrm"
        Me.OvrFrm.Padding = New System.Windows.Forms.Padding(6)
        Me.OvrFrm.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OvrFrm.Size = New System.Drawing.Size(215, 78)
        Me.OvrFrm.TabIndex = 2
        Me.OvrFrm.TabStop = False
        Me.OvrFrm.Text = "Overrides"
        '
        'OvrLyo
        '
        Me.OvrLyo.AutoSize = True
        Me.OvrLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.OvrLyo.ColumnCount = 3
        Me.OvrLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.OvrLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.OvrLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.OvrLyo.Controls.Add(Me.LaySel, 2, 0)
        Me.OvrLyo.Controls.Add(Me.OvrFnt, 1, 1)
        Me.OvrLyo.Controls.Add(Me.Label28, 0, 0)
        Me.OvrLyo.Controls.Add(Me.InsLay, 1, 0)
        Me.OvrLyo.Controls.Add(Me.Label17, 0, 1)
        Me.OvrLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OvrLyo.Location = New System.Drawing.Point(6, 19)
        Me.OvrLyo.Name = "OvrLyo"
        Me.OvrLyo.RowCount = 2
        Me.OvrLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OvrLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OvrLyo.Size = New System.Drawing.Size(203, 53)
        Me.OvrLyo.TabIndex = 6
        '
        'FrmLyo
        '
        Me.FrmLyo.AutoSize = True
        Me.FrmLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.FrmLyo.ColumnCount = 2
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.FrmLyo.Controls.Add(Me.StyFrm, 0, 0)
        Me.FrmLyo.Controls.Add(Me.ColFrm, 1, 2)
        Me.FrmLyo.Controls.Add(Me.PrmFrm, 1, 0)
        Me.FrmLyo.Controls.Add(Me.OvrFrm, 1, 1)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 4
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Size = New System.Drawing.Size(360, 161)
        Me.FrmLyo.TabIndex = 4
        '
        'PriStyleMan
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(366, 167)
        Me.Controls.Add(Me.FrmLyo)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PriStyleMan"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Document Style Manager"
        Me.StyFrm.ResumeLayout(False)
        Me.StyFrm.PerformLayout()
        Me.StyLyo.ResumeLayout(False)
        Me.StyLyo.PerformLayout()
        Me.ColFrm.ResumeLayout(False)
        Me.ColFrm.PerformLayout()
        Me.ColLyo.ResumeLayout(False)
        Me.ColLyo.PerformLayout()
        Me.PrmFrm.ResumeLayout(False)
        Me.PrmFrm.PerformLayout()
        Me.PrmLyo.ResumeLayout(False)
        Me.PrmLyo.PerformLayout()
        Me.OvrFrm.ResumeLayout(False)
        Me.OvrFrm.PerformLayout()
        Me.OvrLyo.ResumeLayout(False)
        Me.OvrLyo.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents Label28 As System.Windows.Forms.Label
    Public WithEvents InsLay As System.Windows.Forms.TextBox
    Public WithEvents StyFrm As System.Windows.Forms.GroupBox
    Public WithEvents StyLst As System.Windows.Forms.ListBox
    Public WithEvents StySaveExt As System.Windows.Forms.Button
    Public WithEvents StyKillExt As System.Windows.Forms.Button
    Public WithEvents ShoHlp As System.Windows.Forms.Button
    Public WithEvents LaySel As System.Windows.Forms.Button
    Public WithEvents ColFrm As System.Windows.Forms.GroupBox
    Public WithEvents PrmFrm As System.Windows.Forms.GroupBox
    Public WithEvents Label17 As System.Windows.Forms.Label
    Public WithEvents OvrFnt As System.Windows.Forms.ComboBox
    Public WithEvents OvrSiz As System.Windows.Forms.TextBox
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents OvrFrm As System.Windows.Forms.GroupBox
    Public WithEvents PagWid As System.Windows.Forms.TextBox
    Public WithEvents PagPik As System.Windows.Forms.Button
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents LinSpc As System.Windows.Forms.TextBox
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents TabScl As System.Windows.Forms.TextBox
    Public WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents StyLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents WrpGapPik As System.Windows.Forms.Button
    Public WithEvents WrpCol As System.Windows.Forms.CheckBox
    Public WithEvents WrpGap As System.Windows.Forms.TextBox
    Public WithEvents WrpHgt As System.Windows.Forms.TextBox
    Public WithEvents WrpHgtPik As System.Windows.Forms.Button
    Public WithEvents WrapGapLbl As System.Windows.Forms.Label
    Public WithEvents WrapDistLbl As System.Windows.Forms.Label
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OvrLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents ColLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents ColScl As System.Windows.Forms.TextBox
    Public WithEvents ImgPik As System.Windows.Forms.Button
    Public WithEvents ImgInd As System.Windows.Forms.TextBox
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents WrdFnt As System.Windows.Forms.TextBox
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents ImgScl As System.Windows.Forms.TextBox
End Class
