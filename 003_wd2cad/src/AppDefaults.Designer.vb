<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AppDefaults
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
        Me.ShoHlp = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.Accept = New System.Windows.Forms.Button()
        Me.BtnLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.OthFrm = New System.Windows.Forms.GroupBox()
        Me.OthLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.TogApp = New System.Windows.Forms.CheckBox()
        Me.DelTim = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.UpdOpn = New System.Windows.Forms.CheckBox()
        Me.AleDia = New System.Windows.Forms.CheckBox()
        Me.BtnLyo.SuspendLayout()
        Me.FrmLyo.SuspendLayout()
        Me.OthFrm.SuspendLayout()
        Me.OthLyo.SuspendLayout()
        Me.SuspendLayout()
        '
        'ShoHlp
        '
        Me.ShoHlp.BackColor = System.Drawing.SystemColors.Control
        Me.ShoHlp.Cursor = System.Windows.Forms.Cursors.Default
        Me.ShoHlp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ShoHlp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ShoHlp.Location = New System.Drawing.Point(181, 6)
        Me.ShoHlp.Margin = New System.Windows.Forms.Padding(3, 6, 3, 3)
        Me.ShoHlp.Name = "ShoHlp"
        Me.ShoHlp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShoHlp.Size = New System.Drawing.Size(83, 28)
        Me.ShoHlp.TabIndex = 3
        Me.ShoHlp.Text = "Help ..."
        Me.ShoHlp.UseVisualStyleBackColor = True
        '
        'Cancel
        '
        Me.Cancel.BackColor = System.Drawing.SystemColors.Control
        Me.Cancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Cancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cancel.Location = New System.Drawing.Point(92, 6)
        Me.Cancel.Margin = New System.Windows.Forms.Padding(3, 6, 3, 3)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cancel.Size = New System.Drawing.Size(82, 28)
        Me.Cancel.TabIndex = 2
        Me.Cancel.Text = "Cancel"
        Me.Cancel.UseVisualStyleBackColor = True
        '
        'Accept
        '
        Me.Accept.BackColor = System.Drawing.SystemColors.Control
        Me.Accept.Cursor = System.Windows.Forms.Cursors.Default
        Me.Accept.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Accept.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Accept.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Accept.Location = New System.Drawing.Point(3, 6)
        Me.Accept.Margin = New System.Windows.Forms.Padding(3, 6, 3, 3)
        Me.Accept.Name = "Accept"
        Me.Accept.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Accept.Size = New System.Drawing.Size(82, 28)
        Me.Accept.TabIndex = 1
        Me.Accept.Text = "OK"
        Me.Accept.UseVisualStyleBackColor = True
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
        Me.BtnLyo.Location = New System.Drawing.Point(9, 127)
        Me.BtnLyo.Name = "BtnLyo"
        Me.BtnLyo.RowCount = 1
        Me.BtnLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.BtnLyo.Size = New System.Drawing.Size(267, 37)
        Me.BtnLyo.TabIndex = 4
        '
        'FrmLyo
        '
        Me.FrmLyo.ColumnCount = 1
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.OthFrm, 0, 0)
        Me.FrmLyo.Controls.Add(Me.BtnLyo, 0, 1)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(3, 3)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 2
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.FrmLyo.Size = New System.Drawing.Size(286, 167)
        Me.FrmLyo.TabIndex = 6
        '
        'OthFrm
        '
        Me.OthFrm.AutoSize = True
        Me.OthFrm.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.OthFrm.Controls.Add(Me.OthLyo)
        Me.OthFrm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OthFrm.Location = New System.Drawing.Point(3, 3)
        Me.OthFrm.Name = "OthFrm"
        Me.OthFrm.Size = New System.Drawing.Size(280, 118)
        Me.OthFrm.TabIndex = 8
        Me.OthFrm.TabStop = False
        Me.OthFrm.Text = "Other Parameters"
        '
        'OthLyo
        '
        Me.OthLyo.AutoSize = True
        Me.OthLyo.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.OthLyo.ColumnCount = 3
        Me.OthLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.OthLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.OthLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.OthLyo.Controls.Add(Me.TogApp, 0, 3)
        Me.OthLyo.Controls.Add(Me.DelTim, 2, 4)
        Me.OthLyo.Controls.Add(Me.Label21, 1, 4)
        Me.OthLyo.Controls.Add(Me.UpdOpn, 0, 1)
        Me.OthLyo.Controls.Add(Me.AleDia, 0, 0)
        Me.OthLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OthLyo.Location = New System.Drawing.Point(3, 16)
        Me.OthLyo.Name = "OthLyo"
        Me.OthLyo.RowCount = 5
        Me.OthLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OthLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OthLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OthLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OthLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.OthLyo.Size = New System.Drawing.Size(274, 99)
        Me.OthLyo.TabIndex = 6
        '
        'TogApp
        '
        Me.TogApp.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.TogApp.AutoSize = True
        Me.TogApp.BackColor = System.Drawing.SystemColors.Control
        Me.OthLyo.SetColumnSpan(Me.TogApp, 3)
        Me.TogApp.Cursor = System.Windows.Forms.Cursors.Default
        Me.TogApp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.TogApp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TogApp.Location = New System.Drawing.Point(3, 51)
        Me.TogApp.Name = "TogApp"
        Me.TogApp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TogApp.Size = New System.Drawing.Size(181, 18)
        Me.TogApp.TabIndex = 4
        Me.TogApp.Text = "Toggle Apps Before Processing"
        Me.TogApp.UseVisualStyleBackColor = True
        '
        'DelTim
        '
        Me.DelTim.AcceptsReturn = True
        Me.DelTim.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DelTim.BackColor = System.Drawing.SystemColors.Window
        Me.DelTim.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DelTim.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.DelTim.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DelTim.Location = New System.Drawing.Point(120, 75)
        Me.DelTim.MaxLength = 0
        Me.DelTim.Name = "DelTim"
        Me.DelTim.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DelTim.Size = New System.Drawing.Size(151, 20)
        Me.DelTim.TabIndex = 3
        Me.DelTim.Text = "0"
        Me.DelTim.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label21
        '
        Me.Label21.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label21.AutoSize = True
        Me.Label21.BackColor = System.Drawing.SystemColors.Control
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label21.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label21.Location = New System.Drawing.Point(23, 79)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(91, 13)
        Me.Label21.TabIndex = 1
        Me.Label21.Text = "Save Delay (Min):"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'UpdOpn
        '
        Me.UpdOpn.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.UpdOpn.AutoSize = True
        Me.UpdOpn.BackColor = System.Drawing.SystemColors.Control
        Me.UpdOpn.Checked = True
        Me.UpdOpn.CheckState = System.Windows.Forms.CheckState.Checked
        Me.OthLyo.SetColumnSpan(Me.UpdOpn, 3)
        Me.UpdOpn.Cursor = System.Windows.Forms.Cursors.Default
        Me.UpdOpn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.UpdOpn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.UpdOpn.Location = New System.Drawing.Point(3, 27)
        Me.UpdOpn.Name = "UpdOpn"
        Me.UpdOpn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.UpdOpn.Size = New System.Drawing.Size(192, 18)
        Me.UpdOpn.TabIndex = 1
        Me.UpdOpn.Text = "Update Objects on Drawing Open"
        Me.UpdOpn.UseVisualStyleBackColor = True
        '
        'AleDia
        '
        Me.AleDia.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.AleDia.AutoSize = True
        Me.AleDia.BackColor = System.Drawing.SystemColors.Control
        Me.OthLyo.SetColumnSpan(Me.AleDia, 3)
        Me.AleDia.Cursor = System.Windows.Forms.Cursors.Default
        Me.AleDia.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.AleDia.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AleDia.Location = New System.Drawing.Point(3, 3)
        Me.AleDia.Name = "AleDia"
        Me.AleDia.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AleDia.Size = New System.Drawing.Size(148, 18)
        Me.AleDia.TabIndex = 0
        Me.AleDia.Text = "Display Alerts As Dialogs"
        Me.AleDia.UseVisualStyleBackColor = True
        '
        'AppDefaults
        '
        Me.AcceptButton = Me.Accept
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(292, 173)
        Me.Controls.Add(Me.FrmLyo)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AppDefaults"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "System Defaults"
        Me.BtnLyo.ResumeLayout(False)
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        Me.OthFrm.ResumeLayout(False)
        Me.OthFrm.PerformLayout()
        Me.OthLyo.ResumeLayout(False)
        Me.OthLyo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents ShoHlp As System.Windows.Forms.Button
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents Accept As System.Windows.Forms.Button
    Friend WithEvents BtnLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OthFrm As System.Windows.Forms.GroupBox
    Friend WithEvents OthLyo As System.Windows.Forms.TableLayoutPanel
    Public WithEvents TogApp As System.Windows.Forms.CheckBox
    Public WithEvents DelTim As System.Windows.Forms.TextBox
    Public WithEvents Label21 As System.Windows.Forms.Label
    Public WithEvents UpdOpn As System.Windows.Forms.CheckBox
    Public WithEvents AleDia As System.Windows.Forms.CheckBox
End Class
