<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PriProperties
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
        Me.PrmFrm = New System.Windows.Forms.GroupBox()
        Me.PrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.SclFac = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.StyLst = New System.Windows.Forms.ComboBox()
        Me.PrcAra = New System.Windows.Forms.TextBox()
        Me.PthRel = New System.Windows.Forms.RadioButton()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.PthAbs = New System.Windows.Forms.RadioButton()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.PrcSel = New System.Windows.Forms.Button()
        Me.PrcFil = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Accept = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.PrmFrm.SuspendLayout()
        Me.PrmLyo.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.BtnLyo.SuspendLayout()
        Me.SuspendLayout()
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
        Me.PrmFrm.Location = New System.Drawing.Point(3, 3)
        Me.PrmFrm.Name = "PrmFrm"
        Me.PrmFrm.Padding = New System.Windows.Forms.Padding(3, 3, 3, 6)
        Me.PrmFrm.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PrmFrm.Size = New System.Drawing.Size(402, 152)
        Me.PrmFrm.TabIndex = 0
        Me.PrmFrm.TabStop = False
        Me.PrmFrm.Text = "Document"
        '
        'PrmLyo
        '
        Me.PrmLyo.AutoSize = True
        Me.PrmLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PrmLyo.ColumnCount = 5
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.PrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.PrmLyo.Controls.Add(Me.SclFac, 4, 3)
        Me.PrmLyo.Controls.Add(Me.Label11, 3, 3)
        Me.PrmLyo.Controls.Add(Me.StyLst, 1, 3)
        Me.PrmLyo.Controls.Add(Me.PrcAra, 1, 2)
        Me.PrmLyo.Controls.Add(Me.PthRel, 2, 1)
        Me.PrmLyo.Controls.Add(Me.Label7, 0, 0)
        Me.PrmLyo.Controls.Add(Me.PthAbs, 1, 1)
        Me.PrmLyo.Controls.Add(Me.Label6, 0, 2)
        Me.PrmLyo.Controls.Add(Me.PrcSel, 4, 0)
        Me.PrmLyo.Controls.Add(Me.PrcFil, 1, 0)
        Me.PrmLyo.Controls.Add(Me.Label22, 0, 3)
        Me.PrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrmLyo.Location = New System.Drawing.Point(3, 16)
        Me.PrmLyo.Name = "PrmLyo"
        Me.PrmLyo.RowCount = 4
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.PrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.PrmLyo.Size = New System.Drawing.Size(396, 130)
        Me.PrmLyo.TabIndex = 5
        '
        'SclFac
        '
        Me.SclFac.AcceptsReturn = True
        Me.SclFac.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SclFac.BackColor = System.Drawing.SystemColors.Window
        Me.SclFac.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SclFac.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.SclFac.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SclFac.Location = New System.Drawing.Point(317, 103)
        Me.SclFac.MaxLength = 0
        Me.SclFac.Name = "SclFac"
        Me.SclFac.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SclFac.Size = New System.Drawing.Size(76, 20)
        Me.SclFac.TabIndex = 6
        Me.SclFac.Text = "0.00"
        Me.SclFac.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label11
        '
        Me.Label11.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label11.AutoSize = True
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(277, 106)
        Me.Label11.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(37, 13)
        Me.Label11.TabIndex = 11
        Me.Label11.Text = "Scale:"
        '
        'StyLst
        '
        Me.StyLst.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.StyLst.BackColor = System.Drawing.SystemColors.Window
        Me.PrmLyo.SetColumnSpan(Me.StyLst, 2)
        Me.StyLst.Cursor = System.Windows.Forms.Cursors.Default
        Me.StyLst.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.StyLst.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.StyLst.ForeColor = System.Drawing.SystemColors.WindowText
        Me.StyLst.Location = New System.Drawing.Point(42, 102)
        Me.StyLst.Name = "StyLst"
        Me.StyLst.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StyLst.Size = New System.Drawing.Size(229, 21)
        Me.StyLst.TabIndex = 5
        '
        'PrcAra
        '
        Me.PrcAra.AcceptsReturn = True
        Me.PrcAra.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrcAra.BackColor = System.Drawing.SystemColors.Window
        Me.PrmLyo.SetColumnSpan(Me.PrcAra, 3)
        Me.PrcAra.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.PrcAra.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.PrcAra.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PrcAra.Location = New System.Drawing.Point(42, 70)
        Me.PrcAra.MaxLength = 0
        Me.PrcAra.Name = "PrcAra"
        Me.PrcAra.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PrcAra.Size = New System.Drawing.Size(269, 20)
        Me.PrcAra.TabIndex = 4
        '
        'PthRel
        '
        Me.PthRel.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.PthRel.AutoSize = True
        Me.PthRel.Location = New System.Drawing.Point(139, 39)
        Me.PthRel.Name = "PthRel"
        Me.PthRel.Size = New System.Drawing.Size(89, 17)
        Me.PthRel.TabIndex = 3
        Me.PthRel.TabStop = True
        Me.PthRel.Text = "Relative Path"
        Me.PthRel.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(10, 9)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(26, 13)
        Me.Label7.TabIndex = 5
        Me.Label7.Text = "File:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'PthAbs
        '
        Me.PthAbs.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.PthAbs.AutoSize = True
        Me.PthAbs.Location = New System.Drawing.Point(42, 39)
        Me.PthAbs.Name = "PthAbs"
        Me.PthAbs.Size = New System.Drawing.Size(91, 17)
        Me.PthAbs.TabIndex = 2
        Me.PthAbs.TabStop = True
        Me.PthAbs.Text = "Absolute Path"
        Me.PthAbs.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(6, 73)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(30, 13)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "Link:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'PrcSel
        '
        Me.PrcSel.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrcSel.BackColor = System.Drawing.SystemColors.Control
        Me.PrcSel.Cursor = System.Windows.Forms.Cursors.Default
        Me.PrcSel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.PrcSel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PrcSel.Location = New System.Drawing.Point(317, 4)
        Me.PrcSel.Name = "PrcSel"
        Me.PrcSel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PrcSel.Size = New System.Drawing.Size(76, 24)
        Me.PrcSel.TabIndex = 1
        Me.PrcSel.Text = "Select ..."
        Me.PrcSel.UseVisualStyleBackColor = True
        '
        'PrcFil
        '
        Me.PrcFil.AcceptsReturn = True
        Me.PrcFil.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PrcFil.BackColor = System.Drawing.SystemColors.Window
        Me.PrmLyo.SetColumnSpan(Me.PrcFil, 3)
        Me.PrcFil.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.PrcFil.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.PrcFil.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PrcFil.Location = New System.Drawing.Point(42, 6)
        Me.PrcFil.MaxLength = 0
        Me.PrcFil.Name = "PrcFil"
        Me.PrcFil.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PrcFil.Size = New System.Drawing.Size(269, 20)
        Me.PrcFil.TabIndex = 0
        '
        'Label22
        '
        Me.Label22.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label22.AutoSize = True
        Me.Label22.BackColor = System.Drawing.SystemColors.Control
        Me.Label22.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label22.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label22.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label22.Location = New System.Drawing.Point(3, 106)
        Me.Label22.Name = "Label22"
        Me.Label22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label22.Size = New System.Drawing.Size(33, 13)
        Me.Label22.TabIndex = 7
        Me.Label22.Text = "Style:"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Accept
        '
        Me.Accept.BackColor = System.Drawing.SystemColors.Control
        Me.Accept.Cursor = System.Windows.Forms.Cursors.Default
        Me.Accept.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Accept.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Accept.Location = New System.Drawing.Point(3, 6)
        Me.Accept.Margin = New System.Windows.Forms.Padding(3, 6, 3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Accept.Size = New System.Drawing.Size(95, 28)
        Me.Accept.TabIndex = 1
        Me.Accept.Text = "OK"
        Me.Accept.UseVisualStyleBackColor = True
        '
        'Cancel
        '
        Me.Cancel.BackColor = System.Drawing.SystemColors.Control
        Me.Cancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Cancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cancel.Location = New System.Drawing.Point(105, 6)
        Me.Cancel.Margin = New System.Windows.Forms.Padding(3, 6, 3, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cancel.Size = New System.Drawing.Size(95, 28)
        Me.Cancel.TabIndex = 2
        Me.Cancel.Text = "Cancel"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'ShoHlp
        '
        Me.ShoHlp.BackColor = System.Drawing.SystemColors.Control
        Me.ShoHlp.Cursor = System.Windows.Forms.Cursors.Default
        Me.ShoHlp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ShoHlp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ShoHlp.Location = New System.Drawing.Point(207, 6)
        Me.ShoHlp.Margin = New System.Windows.Forms.Padding(3, 6, 3, 3)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShoHlp.Size = New System.Drawing.Size(96, 28)
        Me.ShoHlp.TabIndex = 3
        Me.ShoHlp.Text = "Help ..."
        Me.ShoHlp.UseVisualStyleBackColor = True
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 1)
        Me.FrmLyo.Controls.Add(Me.PrmFrm, 0, 0)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 2
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.FrmLyo.Size = New System.Drawing.Size(408, 201)
        Me.FrmLyo.TabIndex = 4
        '
        'BtnLyo
        '
        Me.BtnLyo.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BtnLyo.AutoSize = True
        Me.BtnLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BtnLyo.ColumnCount = 3
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33333!))
        Me.BtnLyo.Controls.Add(Me.Accept, 0, 0)
        Me.BtnLyo.Controls.Add(Me.Cancel, 1, 0)
        Me.BtnLyo.Controls.Add(Me.ShoHlp, 2, 0)
        Me.BtnLyo.Location = New System.Drawing.Point(51, 161)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(306, 37)
        Me.BtnLyo.TabIndex = 5
        '
        'PriProperties
        '
        Me.AcceptButton = Me.Accept
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(414, 207)
        Me.Controls.Add(Me.FrmLyo)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(420, 235)
        Me.Name = "PriProperties"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Tag = ""
        Me.Text = "Existing Document Properties"
        Me.PrmFrm.ResumeLayout(False)
        Me.PrmFrm.PerformLayout()
        Me.PrmLyo.ResumeLayout(False)
        Me.PrmLyo.PerformLayout()
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.BtnLyo.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Public WithEvents PrmFrm As System.Windows.Forms.GroupBox

    Public WithEvents Label6 As System.Windows.Forms.Label

    Public WithEvents Label7 As System.Windows.Forms.Label

    Public WithEvents PrcFil As System.Windows.Forms.TextBox

    Public WithEvents PrcSel As System.Windows.Forms.Button

    Public WithEvents PrcAra As System.Windows.Forms.TextBox

    Public WithEvents Label22 As System.Windows.Forms.Label

    Public WithEvents StyLst As System.Windows.Forms.ComboBox

    Public WithEvents Label11 As System.Windows.Forms.Label

    Public WithEvents SclFac As System.Windows.Forms.TextBox

    Public WithEvents Accept As System.Windows.Forms.Button

    Public WithEvents Cancel As System.Windows.Forms.Button

    Public WithEvents ShoHlp As System.Windows.Forms.Button

    Friend WithEvents PthRel As System.Windows.Forms.RadioButton

    Friend WithEvents PthAbs As System.Windows.Forms.RadioButton

    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel

    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel

    Friend WithEvents PrmLyo As System.Windows.Forms.TableLayoutPanel

End Class
