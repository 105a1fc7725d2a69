<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PriCreateNew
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
		Me.components = New System.ComponentModel.Container
		Me.TooTip = New System.Windows.Forms.ToolTip(Me.components)
		Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel
		Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel
		Me.Accept = New System.Windows.Forms.Button
		Me.Cancel = New System.Windows.Forms.Button
		Me.ShoHlp = New System.Windows.Forms.Button
		Me.InsFrm = New System.Windows.Forms.GroupBox
		Me.InsLyo = New System.Windows.Forms.TableLayoutPanel
		Me.InsPik = New System.Windows.Forms.Button
		Me.SclFac = New System.Windows.Forms.TextBox
		Me.VerPos = New System.Windows.Forms.TextBox
		Me.Label3 = New System.Windows.Forms.Label
		Me.HorPos = New System.Windows.Forms.TextBox
		Me.Label4 = New System.Windows.Forms.Label
		Me.Label5 = New System.Windows.Forms.Label
		Me.OptFrm = New System.Windows.Forms.GroupBox
		Me.OptLyo = New System.Windows.Forms.TableLayoutPanel
		Me.ClsDia = New System.Windows.Forms.CheckBox
		Me.Label6 = New System.Windows.Forms.Label
		Me.StyLst = New System.Windows.Forms.ComboBox
		Me.RelPth = New System.Windows.Forms.CheckBox
		Me.ZomAre = New System.Windows.Forms.CheckBox
		Me.ConFrm = New System.Windows.Forms.GroupBox
		Me.ConLyo = New System.Windows.Forms.TableLayoutPanel
		Me.ConChk = New System.Windows.Forms.Button
		Me.SavFil = New System.Windows.Forms.CheckBox
		Me.ConRng = New System.Windows.Forms.Label
		Me.ConFil = New System.Windows.Forms.Label
		Me.Label7 = New System.Windows.Forms.Label
		Me.Label8 = New System.Windows.Forms.Label
		Me.ComboBox1 = New System.Windows.Forms.ComboBox
		Me.FrmLyo.SuspendLayout()
		Me.BtnLyo.SuspendLayout()
		Me.InsFrm.SuspendLayout()
		Me.InsLyo.SuspendLayout()
		Me.OptFrm.SuspendLayout()
		Me.OptLyo.SuspendLayout()
		Me.ConFrm.SuspendLayout()
		Me.ConLyo.SuspendLayout()
		Me.SuspendLayout()
		'
		'FrmLyo
		'
		Me.FrmLyo.ColumnCount = 1
		Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 3)
		Me.FrmLyo.Controls.Add(Me.InsFrm, 0, 1)
		Me.FrmLyo.Controls.Add(Me.OptFrm, 0, 2)
		Me.FrmLyo.Controls.Add(Me.ConFrm, 0, 0)
		Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
		Me.FrmLyo.Location = New System.Drawing.Point(6, 6)
		Me.FrmLyo.Name = "FrmLyo"
		Me.FrmLyo.RowCount = 4
		Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
		Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
		Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
		Me.FrmLyo.Size = New System.Drawing.Size(507, 273)
		Me.FrmLyo.TabIndex = 7
		'
		'BtnLyo
		'
		Me.BtnLyo.Anchor = System.Windows.Forms.AnchorStyles.None
		Me.BtnLyo.AutoSize = True
		Me.BtnLyo.ColumnCount = 3
		Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
		Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
		Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
		Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
		Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
		Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
		Me.BtnLyo.Location = New System.Drawing.Point(93, 236)
		Me.BtnLyo.Name = "BtnLyo"
		Me.BtnLyo.RowCount = 1
		Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.BtnLyo.Size = New System.Drawing.Size(321, 34)
		Me.BtnLyo.TabIndex = 7
		'
		'Accept
		'
		Me.Accept.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
		Me.Accept.BackColor = System.Drawing.SystemColors.Control
		Me.Accept.Cursor = System.Windows.Forms.Cursors.Default
		Me.Accept.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.Accept.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Accept.Location = New System.Drawing.Point(3, 3)
		Me.Accept.Name = "Accept"
		Me.Accept.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Accept.Size = New System.Drawing.Size(101, 28)
		Me.Accept.TabIndex = 3
		Me.Accept.Text = "Start"
		Me.Accept.UseVisualStyleBackColor = True
		'
		'Cancel
		'
		Me.Cancel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
		Me.Cancel.BackColor = System.Drawing.SystemColors.Control
		Me.Cancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.Cancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.Cancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Cancel.Location = New System.Drawing.Point(110, 3)
		Me.Cancel.Name = "Cancel"
		Me.Cancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Cancel.Size = New System.Drawing.Size(101, 28)
		Me.Cancel.TabIndex = 4
		Me.Cancel.Text = "Exit"
		Me.Cancel.UseVisualStyleBackColor = True
		'
		'ShoHlp
		'
		Me.ShoHlp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
		Me.ShoHlp.BackColor = System.Drawing.SystemColors.Control
		Me.ShoHlp.Cursor = System.Windows.Forms.Cursors.Default
		Me.ShoHlp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.ShoHlp.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ShoHlp.Location = New System.Drawing.Point(217, 3)
		Me.ShoHlp.Name = "ShoHlp"
		Me.ShoHlp.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShoHlp.Size = New System.Drawing.Size(101, 28)
		Me.ShoHlp.TabIndex = 5
		Me.ShoHlp.Text = "Help ..."
		Me.ShoHlp.UseVisualStyleBackColor = True
		'
		'InsFrm
		'
		Me.InsFrm.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
		Me.InsFrm.AutoSize = True
		Me.InsFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
		Me.InsFrm.BackColor = System.Drawing.SystemColors.Control
		Me.InsFrm.Controls.Add(Me.InsLyo)
		Me.InsFrm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.InsFrm.ForeColor = System.Drawing.SystemColors.ControlText
		Me.InsFrm.Location = New System.Drawing.Point(6, 132)
		Me.InsFrm.Margin = New System.Windows.Forms.Padding(6, 3, 6, 3)
		Me.InsFrm.Name = "InsFrm"
		Me.InsFrm.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.InsFrm.Size = New System.Drawing.Size(495, 46)
		Me.InsFrm.TabIndex = 1
		Me.InsFrm.TabStop = False
		Me.InsFrm.Text = "Insertion Parameters"
		'
		'InsLyo
		'
		Me.InsLyo.AutoSize = True
		Me.InsLyo.ColumnCount = 7
		Me.InsLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
		Me.InsLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
		Me.InsLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
		Me.InsLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
		Me.InsLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
		Me.InsLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
		Me.InsLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
		Me.InsLyo.Controls.Add(Me.InsPik, 0, 0)
		Me.InsLyo.Controls.Add(Me.SclFac, 6, 0)
		Me.InsLyo.Controls.Add(Me.VerPos, 4, 0)
		Me.InsLyo.Controls.Add(Me.Label3, 5, 0)
		Me.InsLyo.Controls.Add(Me.HorPos, 2, 0)
		Me.InsLyo.Controls.Add(Me.Label4, 3, 0)
		Me.InsLyo.Controls.Add(Me.Label5, 1, 0)
		Me.InsLyo.Dock = System.Windows.Forms.DockStyle.Fill
		Me.InsLyo.Location = New System.Drawing.Point(3, 16)
		Me.InsLyo.Name = "InsLyo"
		Me.InsLyo.RowCount = 1
		Me.InsLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.InsLyo.Size = New System.Drawing.Size(489, 27)
		Me.InsLyo.TabIndex = 7
		'
		'InsPik
		'
		Me.InsPik.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
		Me.InsPik.BackColor = System.Drawing.SystemColors.Control
		Me.InsPik.Cursor = System.Windows.Forms.Cursors.Default
		Me.InsPik.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.InsPik.ForeColor = System.Drawing.SystemColors.ControlText
		Me.InsPik.Location = New System.Drawing.Point(3, 3)
		Me.InsPik.Name = "InsPik"
		Me.InsPik.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.InsPik.Size = New System.Drawing.Size(56, 21)
		Me.InsPik.TabIndex = 0
		Me.InsPik.Text = "Pick <"
		Me.InsPik.UseVisualStyleBackColor = True
		'
		'SclFac
		'
		Me.SclFac.AcceptsReturn = True
		Me.SclFac.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.SclFac.BackColor = System.Drawing.SystemColors.Window
		Me.SclFac.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.SclFac.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.SclFac.ForeColor = System.Drawing.SystemColors.WindowText
		Me.SclFac.Location = New System.Drawing.Point(425, 3)
		Me.SclFac.MaxLength = 0
		Me.SclFac.Name = "SclFac"
		Me.SclFac.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.SclFac.Size = New System.Drawing.Size(61, 20)
		Me.SclFac.TabIndex = 3
		Me.SclFac.Text = "1.00"
		Me.SclFac.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'VerPos
		'
		Me.VerPos.AcceptsReturn = True
		Me.VerPos.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.VerPos.BackColor = System.Drawing.SystemColors.Window
		Me.VerPos.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.VerPos.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.VerPos.ForeColor = System.Drawing.SystemColors.WindowText
		Me.VerPos.Location = New System.Drawing.Point(248, 3)
		Me.VerPos.MaxLength = 0
		Me.VerPos.Name = "VerPos"
		Me.VerPos.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.VerPos.Size = New System.Drawing.Size(127, 20)
		Me.VerPos.TabIndex = 2
		Me.VerPos.Text = "0.00"
		Me.VerPos.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Label3
		'
		Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.Right
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label3.Location = New System.Drawing.Point(381, 5)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(38, 17)
		Me.Label3.TabIndex = 6
		Me.Label3.Text = "Scale:"
		Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'HorPos
		'
		Me.HorPos.AcceptsReturn = True
		Me.HorPos.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.HorPos.BackColor = System.Drawing.SystemColors.Window
		Me.HorPos.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.HorPos.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.HorPos.ForeColor = System.Drawing.SystemColors.WindowText
		Me.HorPos.Location = New System.Drawing.Point(90, 3)
		Me.HorPos.MaxLength = 0
		Me.HorPos.Name = "HorPos"
		Me.HorPos.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.HorPos.Size = New System.Drawing.Size(127, 20)
		Me.HorPos.TabIndex = 1
		Me.HorPos.Text = "0.00"
		Me.HorPos.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Label4
		'
		Me.Label4.Anchor = System.Windows.Forms.AnchorStyles.Right
		Me.Label4.BackColor = System.Drawing.SystemColors.Control
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label4.Location = New System.Drawing.Point(223, 5)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(19, 17)
		Me.Label4.TabIndex = 4
		Me.Label4.Text = "Y:"
		Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'Label5
		'
		Me.Label5.Anchor = System.Windows.Forms.AnchorStyles.Right
		Me.Label5.BackColor = System.Drawing.SystemColors.Control
		Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label5.Location = New System.Drawing.Point(65, 5)
		Me.Label5.Name = "Label5"
		Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label5.Size = New System.Drawing.Size(19, 17)
		Me.Label5.TabIndex = 1
		Me.Label5.Text = "X:"
		Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
		'
		'OptFrm
		'
		Me.OptFrm.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
		Me.OptFrm.AutoSize = True
		Me.OptFrm.BackColor = System.Drawing.SystemColors.Control
		Me.OptFrm.Controls.Add(Me.OptLyo)
		Me.OptFrm.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.OptFrm.ForeColor = System.Drawing.SystemColors.ControlText
		Me.OptFrm.Location = New System.Drawing.Point(6, 184)
		Me.OptFrm.Margin = New System.Windows.Forms.Padding(6, 3, 6, 3)
		Me.OptFrm.Name = "OptFrm"
		Me.OptFrm.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.OptFrm.Size = New System.Drawing.Size(495, 46)
		Me.OptFrm.TabIndex = 2
		Me.OptFrm.TabStop = False
		Me.OptFrm.Text = "Options"
		'
		'OptLyo
		'
		Me.OptLyo.AutoSize = True
		Me.OptLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
		Me.OptLyo.ColumnCount = 5
		Me.OptLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
		Me.OptLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.OptLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
		Me.OptLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
		Me.OptLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
		Me.OptLyo.Controls.Add(Me.ClsDia, 4, 0)
		Me.OptLyo.Controls.Add(Me.Label6, 0, 0)
		Me.OptLyo.Controls.Add(Me.StyLst, 1, 0)
		Me.OptLyo.Controls.Add(Me.RelPth, 3, 0)
		Me.OptLyo.Controls.Add(Me.ZomAre, 2, 0)
		Me.OptLyo.Dock = System.Windows.Forms.DockStyle.Fill
		Me.OptLyo.Location = New System.Drawing.Point(3, 16)
		Me.OptLyo.Name = "OptLyo"
		Me.OptLyo.RowCount = 1
		Me.OptLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.OptLyo.Size = New System.Drawing.Size(489, 27)
		Me.OptLyo.TabIndex = 4
		'
		'ClsDia
		'
		Me.ClsDia.Anchor = System.Windows.Forms.AnchorStyles.Left
		Me.ClsDia.AutoSize = True
		Me.ClsDia.BackColor = System.Drawing.SystemColors.Control
		Me.ClsDia.Cursor = System.Windows.Forms.Cursors.Default
		Me.ClsDia.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.ClsDia.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ClsDia.Location = New System.Drawing.Point(401, 5)
		Me.ClsDia.Name = "ClsDia"
		Me.ClsDia.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ClsDia.Size = New System.Drawing.Size(85, 17)
		Me.ClsDia.TabIndex = 3
		Me.ClsDia.Text = "Close Dialog"
		Me.ClsDia.UseVisualStyleBackColor = True
		'
		'Label6
		'
		Me.Label6.Anchor = System.Windows.Forms.AnchorStyles.Right
		Me.Label6.AutoSize = True
		Me.Label6.BackColor = System.Drawing.SystemColors.Control
		Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label6.Location = New System.Drawing.Point(3, 7)
		Me.Label6.Name = "Label6"
		Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label6.Size = New System.Drawing.Size(33, 13)
		Me.Label6.TabIndex = 0
		Me.Label6.Text = "Style:"
		Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'StyLst
		'
		Me.StyLst.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.StyLst.BackColor = System.Drawing.SystemColors.Window
		Me.StyLst.Cursor = System.Windows.Forms.Cursors.Default
		Me.StyLst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.StyLst.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.StyLst.ForeColor = System.Drawing.SystemColors.WindowText
		Me.StyLst.Location = New System.Drawing.Point(42, 3)
		Me.StyLst.Name = "StyLst"
		Me.StyLst.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StyLst.Size = New System.Drawing.Size(173, 21)
		Me.StyLst.Sorted = True
		Me.StyLst.TabIndex = 0
		'
		'RelPth
		'
		Me.RelPth.Anchor = System.Windows.Forms.AnchorStyles.Left
		Me.RelPth.AutoSize = True
		Me.RelPth.BackColor = System.Drawing.SystemColors.Control
		Me.RelPth.Cursor = System.Windows.Forms.Cursors.Default
		Me.RelPth.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.RelPth.ForeColor = System.Drawing.SystemColors.ControlText
		Me.RelPth.Location = New System.Drawing.Point(305, 5)
		Me.RelPth.Name = "RelPth"
		Me.RelPth.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.RelPth.Size = New System.Drawing.Size(90, 17)
		Me.RelPth.TabIndex = 2
		Me.RelPth.Text = "Relative Path"
		Me.RelPth.UseVisualStyleBackColor = True
		'
		'ZomAre
		'
		Me.ZomAre.Anchor = System.Windows.Forms.AnchorStyles.Left
		Me.ZomAre.AutoSize = True
		Me.ZomAre.BackColor = System.Drawing.SystemColors.Control
		Me.ZomAre.Cursor = System.Windows.Forms.Cursors.Default
		Me.ZomAre.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.ZomAre.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ZomAre.Location = New System.Drawing.Point(221, 5)
		Me.ZomAre.Name = "ZomAre"
		Me.ZomAre.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ZomAre.Size = New System.Drawing.Size(78, 17)
		Me.ZomAre.TabIndex = 1
		Me.ZomAre.Text = "Zoom Area"
		Me.ZomAre.UseVisualStyleBackColor = True
		'
		'ConFrm
		'
		Me.ConFrm.AutoSize = True
		Me.ConFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
		Me.ConFrm.Controls.Add(Me.ConLyo)
		Me.ConFrm.Dock = System.Windows.Forms.DockStyle.Fill
		Me.ConFrm.Location = New System.Drawing.Point(3, 3)
		Me.ConFrm.Name = "ConFrm"
		Me.ConFrm.Size = New System.Drawing.Size(501, 123)
		Me.ConFrm.TabIndex = 10
		Me.ConFrm.TabStop = False
		Me.ConFrm.Text = "Active Document"
		'
		'ConLyo
		'
		Me.ConLyo.AutoSize = True
		Me.ConLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
		Me.ConLyo.ColumnCount = 3
		Me.ConLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
		Me.ConLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
		Me.ConLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.ConLyo.Controls.Add(Me.ConChk, 0, 0)
		Me.ConLyo.Controls.Add(Me.SavFil, 2, 2)
		Me.ConLyo.Controls.Add(Me.ConRng, 2, 1)
		Me.ConLyo.Controls.Add(Me.ConFil, 2, 0)
		Me.ConLyo.Controls.Add(Me.Label7, 1, 1)
		Me.ConLyo.Controls.Add(Me.Label8, 1, 0)
		Me.ConLyo.Dock = System.Windows.Forms.DockStyle.Fill
		Me.ConLyo.Location = New System.Drawing.Point(3, 16)
		Me.ConLyo.Name = "ConLyo"
		Me.ConLyo.RowCount = 3
		Me.ConLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
		Me.ConLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
		Me.ConLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
		Me.ConLyo.Size = New System.Drawing.Size(495, 104)
		Me.ConLyo.TabIndex = 99
		'
		'ConChk
		'
		Me.ConChk.BackColor = System.Drawing.SystemColors.Control
		Me.ConChk.Cursor = System.Windows.Forms.Cursors.Default
		Me.ConChk.Font = New System.Drawing.Font("Wingdings", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
		Me.ConChk.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ConChk.Location = New System.Drawing.Point(3, 3)
		Me.ConChk.Name = "ConChk"
		Me.ConChk.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ConChk.Size = New System.Drawing.Size(28, 28)
		Me.ConChk.TabIndex = 8
		Me.ConChk.Text = "ü"
		Me.ConChk.UseVisualStyleBackColor = True
		'
		'SavFil
		'
		Me.SavFil.Anchor = System.Windows.Forms.AnchorStyles.Left
		Me.SavFil.AutoSize = True
		Me.SavFil.BackColor = System.Drawing.SystemColors.Control
		Me.SavFil.Cursor = System.Windows.Forms.Cursors.Default
		Me.SavFil.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.SavFil.ForeColor = System.Drawing.SystemColors.ControlText
		Me.SavFil.Location = New System.Drawing.Point(100, 84)
		Me.SavFil.Name = "SavFil"
		Me.SavFil.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.SavFil.Size = New System.Drawing.Size(132, 17)
		Me.SavFil.TabIndex = 3
		Me.SavFil.Text = "Save Word Document"
		Me.SavFil.UseVisualStyleBackColor = True
		'
		'ConRng
		'
		Me.ConRng.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.ConRng.BackColor = System.Drawing.SystemColors.Control
		Me.ConRng.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.ConRng.Cursor = System.Windows.Forms.Cursors.Default
		Me.ConRng.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.ConRng.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ConRng.Location = New System.Drawing.Point(100, 58)
		Me.ConRng.Margin = New System.Windows.Forms.Padding(3)
		Me.ConRng.Name = "ConRng"
		Me.ConRng.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ConRng.Size = New System.Drawing.Size(392, 20)
		Me.ConRng.TabIndex = 3
		Me.ConRng.Text = "."
		'
		'ConFil
		'
		Me.ConFil.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.ConFil.AutoSize = True
		Me.ConFil.BackColor = System.Drawing.SystemColors.Control
		Me.ConFil.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.ConFil.Cursor = System.Windows.Forms.Cursors.Default
		Me.ConFil.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.ConFil.ForeColor = System.Drawing.SystemColors.ControlText
		Me.ConFil.Location = New System.Drawing.Point(100, 3)
		Me.ConFil.Margin = New System.Windows.Forms.Padding(3)
		Me.ConFil.Name = "ConFil"
		Me.ConFil.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ConFil.Size = New System.Drawing.Size(392, 49)
		Me.ConFil.TabIndex = 2
		Me.ConFil.Text = "."
		'
		'Label7
		'
		Me.Label7.Anchor = System.Windows.Forms.AnchorStyles.Right
		Me.Label7.AutoSize = True
		Me.Label7.BackColor = System.Drawing.SystemColors.Control
		Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label7.Location = New System.Drawing.Point(40, 61)
		Me.Label7.Name = "Label7"
		Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label7.Size = New System.Drawing.Size(54, 13)
		Me.Label7.TabIndex = 0
		Me.Label7.Text = "Selection:"
		Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'Label8
		'
		Me.Label8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Label8.AutoSize = True
		Me.Label8.BackColor = System.Drawing.SystemColors.Control
		Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label8.Location = New System.Drawing.Point(37, 5)
		Me.Label8.Margin = New System.Windows.Forms.Padding(3, 5, 3, 0)
		Me.Label8.Name = "Label8"
		Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label8.Size = New System.Drawing.Size(57, 13)
		Me.Label8.TabIndex = 1
		Me.Label8.Text = "File Name:"
		Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'ComboBox1
		'
		Me.ComboBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.ComboBox1.BackColor = System.Drawing.SystemColors.Window
		Me.ComboBox1.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ComboBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.ComboBox1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboBox1.Location = New System.Drawing.Point(42, 3)
		Me.ComboBox1.Name = "ComboBox1"
		Me.ComboBox1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboBox1.Size = New System.Drawing.Size(155, 21)
		Me.ComboBox1.Sorted = True
		Me.ComboBox1.TabIndex = 0
		'
		'PriCreateNew
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(519, 285)
		Me.Controls.Add(Me.FrmLyo)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "PriCreateNew"
		Me.Padding = New System.Windows.Forms.Padding(6)
		Me.ShowIcon = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Create New"
		Me.FrmLyo.ResumeLayout(False)
		Me.FrmLyo.PerformLayout()
		Me.BtnLyo.ResumeLayout(False)
		Me.InsFrm.ResumeLayout(False)
		Me.InsFrm.PerformLayout()
		Me.InsLyo.ResumeLayout(False)
		Me.InsLyo.PerformLayout()
		Me.OptFrm.ResumeLayout(False)
		Me.OptFrm.PerformLayout()
		Me.OptLyo.ResumeLayout(False)
		Me.OptLyo.PerformLayout()
		Me.ConFrm.ResumeLayout(False)
		Me.ConFrm.PerformLayout()
		Me.ConLyo.ResumeLayout(False)
		Me.ConLyo.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents TooTip As System.Windows.Forms.ToolTip
	Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
	Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
	Public WithEvents Accept As System.Windows.Forms.Button
	Public WithEvents Cancel As System.Windows.Forms.Button
	Public WithEvents ShoHlp As System.Windows.Forms.Button
	Public WithEvents InsFrm As System.Windows.Forms.GroupBox
	Friend WithEvents InsLyo As System.Windows.Forms.TableLayoutPanel
	Public WithEvents InsPik As System.Windows.Forms.Button
	Public WithEvents SclFac As System.Windows.Forms.TextBox
	Public WithEvents VerPos As System.Windows.Forms.TextBox
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents HorPos As System.Windows.Forms.TextBox
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents OptFrm As System.Windows.Forms.GroupBox
	Friend WithEvents OptLyo As System.Windows.Forms.TableLayoutPanel
	Public WithEvents ClsDia As System.Windows.Forms.CheckBox
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents StyLst As System.Windows.Forms.ComboBox
	Public WithEvents RelPth As System.Windows.Forms.CheckBox
	Public WithEvents ZomAre As System.Windows.Forms.CheckBox
	Friend WithEvents ConFrm As System.Windows.Forms.GroupBox
	Friend WithEvents ConLyo As System.Windows.Forms.TableLayoutPanel
	Public WithEvents ConChk As System.Windows.Forms.Button
	Public WithEvents SavFil As System.Windows.Forms.CheckBox
	Public WithEvents ConRng As System.Windows.Forms.Label
	Public WithEvents ConFil As System.Windows.Forms.Label
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents ComboBox1 As System.Windows.Forms.ComboBox
End Class
