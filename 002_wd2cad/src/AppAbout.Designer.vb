<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AppAbout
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AppAbout))
        Me.FrmLyo = New System.Windows.Forms.TableLayoutPanel()
        Me.AsmNam = New System.Windows.Forms.Label()
        Me.PrdNam = New System.Windows.Forms.Label()
        Me.LogPic = New System.Windows.Forms.PictureBox()
        Me.Accept = New System.Windows.Forms.Button()
        Me.ComNam = New System.Windows.Forms.Label()
        Me.CpyNot = New System.Windows.Forms.Label()
        Me.PrdVer = New System.Windows.Forms.Label()
        Me.FilDat = New System.Windows.Forms.Label()
        Me.FrmLyo.SuspendLayout()
        CType(Me.LogPic, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FrmLyo
        '
        Me.FrmLyo.AutoSize = True
        Me.FrmLyo.ColumnCount = 2
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 133.0!))
        Me.FrmLyo.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.Controls.Add(Me.FilDat, 1, 3)
        Me.FrmLyo.Controls.Add(Me.AsmNam, 1, 1)
        Me.FrmLyo.Controls.Add(Me.PrdNam, 1, 0)
        Me.FrmLyo.Controls.Add(Me.LogPic, 0, 0)
        Me.FrmLyo.Controls.Add(Me.Accept, 0, 7)
        Me.FrmLyo.Controls.Add(Me.ComNam, 1, 5)
        Me.FrmLyo.Controls.Add(Me.CpyNot, 1, 4)
        Me.FrmLyo.Controls.Add(Me.PrdVer, 1, 2)
        Me.FrmLyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmLyo.Location = New System.Drawing.Point(9, 9)
        Me.FrmLyo.Name = "FrmLyo"
        Me.FrmLyo.RowCount = 8
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.FrmLyo.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.FrmLyo.Size = New System.Drawing.Size(289, 151)
        Me.FrmLyo.TabIndex = 2
        '
        'AsmNam
        '
        Me.AsmNam.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.AsmNam.AutoSize = True
        Me.AsmNam.Location = New System.Drawing.Point(139, 22)
        Me.AsmNam.Margin = New System.Windows.Forms.Padding(6, 3, 3, 3)
        Me.AsmNam.Name = "AsmNam"
        Me.AsmNam.Size = New System.Drawing.Size(51, 13)
        Me.AsmNam.TabIndex = 2
        Me.AsmNam.Text = "Assembly"
        Me.AsmNam.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PrdNam
        '
        Me.PrdNam.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.PrdNam.AutoSize = True
        Me.PrdNam.Location = New System.Drawing.Point(139, 3)
        Me.PrdNam.Margin = New System.Windows.Forms.Padding(6, 3, 3, 3)
        Me.PrdNam.Name = "PrdNam"
        Me.PrdNam.Size = New System.Drawing.Size(75, 13)
        Me.PrdNam.TabIndex = 0
        Me.PrdNam.Text = "Product Name"
        Me.PrdNam.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LogPic
        '
        Me.LogPic.BackColor = System.Drawing.Color.White
        Me.LogPic.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LogPic.Dock = System.Windows.Forms.DockStyle.Top
        Me.LogPic.Image = CType(resources.GetObject("LogPic.Image"), System.Drawing.Image)
        Me.LogPic.Location = New System.Drawing.Point(3, 3)
        Me.LogPic.Name = "LogPic"
        Me.FrmLyo.SetRowSpan(Me.LogPic, 6)
        Me.LogPic.Size = New System.Drawing.Size(127, 109)
        Me.LogPic.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.LogPic.TabIndex = 0
        Me.LogPic.TabStop = False
        '
        'Accept
        '
        Me.Accept.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.FrmLyo.SetColumnSpan(Me.Accept, 2)
        Me.Accept.Location = New System.Drawing.Point(108, 124)
        Me.Accept.Margin = New System.Windows.Forms.Padding(0)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(72, 27)
        Me.Accept.TabIndex = 0
        Me.Accept.Text = "&OK"
        '
        'ComNam
        '
        Me.ComNam.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.ComNam.AutoSize = True
        Me.ComNam.Location = New System.Drawing.Point(139, 98)
        Me.ComNam.Margin = New System.Windows.Forms.Padding(6, 3, 3, 3)
        Me.ComNam.Name = "ComNam"
        Me.ComNam.Size = New System.Drawing.Size(82, 13)
        Me.ComNam.TabIndex = 0
        Me.ComNam.Text = "Company Name"
        Me.ComNam.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CpyNot
        '
        Me.CpyNot.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.CpyNot.AutoSize = True
        Me.CpyNot.Location = New System.Drawing.Point(139, 79)
        Me.CpyNot.Margin = New System.Windows.Forms.Padding(6, 3, 3, 3)
        Me.CpyNot.Name = "CpyNot"
        Me.CpyNot.Size = New System.Drawing.Size(51, 13)
        Me.CpyNot.TabIndex = 0
        Me.CpyNot.Text = "Copyright"
        Me.CpyNot.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PrdVer
        '
        Me.PrdVer.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.PrdVer.AutoSize = True
        Me.PrdVer.Location = New System.Drawing.Point(139, 41)
        Me.PrdVer.Margin = New System.Windows.Forms.Padding(6, 3, 3, 3)
        Me.PrdVer.Name = "PrdVer"
        Me.PrdVer.Size = New System.Drawing.Size(42, 13)
        Me.PrdVer.TabIndex = 0
        Me.PrdVer.Text = "Version"
        Me.PrdVer.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FilDat
        '
        Me.FilDat.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.FilDat.AutoSize = True
        Me.FilDat.Location = New System.Drawing.Point(139, 60)
        Me.FilDat.Margin = New System.Windows.Forms.Padding(6, 3, 3, 3)
        Me.FilDat.Name = "FilDat"
        Me.FilDat.Size = New System.Drawing.Size(42, 13)
        Me.FilDat.TabIndex = 3
        Me.FilDat.Text = "Version"
        Me.FilDat.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'AppAbout
        '
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(307, 169)
        Me.Controls.Add(Me.FrmLyo)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AppAbout"
        Me.Padding = New System.Windows.Forms.Padding(9)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "About"
        Me.FrmLyo.ResumeLayout(False)
        Me.FrmLyo.PerformLayout()
        CType(Me.LogPic, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FrmLyo As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents CpyNot As System.Windows.Forms.Label
    Friend WithEvents PrdVer As System.Windows.Forms.Label
    Friend WithEvents PrdNam As System.Windows.Forms.Label
    Friend WithEvents LogPic As System.Windows.Forms.PictureBox
    Friend WithEvents Accept As System.Windows.Forms.Button
    Friend WithEvents AsmNam As System.Windows.Forms.Label
    Friend WithEvents ComNam As System.Windows.Forms.Label
    Friend WithEvents FilDat As System.Windows.Forms.Label

End Class
