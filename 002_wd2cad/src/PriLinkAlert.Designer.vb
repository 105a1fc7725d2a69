<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PriLinkAlert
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LinkText = New System.Windows.Forms.Label()
        Me.LinkName = New System.Windows.Forms.Label()
        Me.Accept = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LinkText
        '
        Me.LinkText.AutoSize = True
        Me.LinkText.Location = New System.Drawing.Point(12, 12)
        Me.LinkText.Name = "LinkText"
        Me.LinkText.Size = New System.Drawing.Size(180, 13)
        Me.LinkText.TabIndex = 0
        Me.LinkText.Text = "The Word link has been created."
        '
        'LinkName
        '
        Me.LinkName.AutoSize = True
        Me.LinkName.Location = New System.Drawing.Point(12, 36)
        Me.LinkName.Name = "LinkName"
        Me.LinkName.Size = New System.Drawing.Size(38, 13)
        Me.LinkName.TabIndex = 1
        Me.LinkName.Text = "Name:"
        '
        'Accept
        '
        Me.Accept.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Accept.Location = New System.Drawing.Point(197, 64)
        Me.Accept.Name = "Accept"
        Me.Accept.Size = New System.Drawing.Size(75, 23)
        Me.Accept.TabIndex = 2
        Me.Accept.Text = "OK"
        Me.Accept.UseVisualStyleBackColor = True
        '
        'PriLinkAlert
        '
        Me.AcceptButton = Me.Accept
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Accept
        Me.ClientSize = New System.Drawing.Size(284, 99)
        Me.Controls.Add(Me.Accept)
        Me.Controls.Add(Me.LinkName)
        Me.Controls.Add(Me.LinkText)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PriLinkAlert"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "WD2CAD Link"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LinkText As System.Windows.Forms.Label
    Friend WithEvents LinkName As System.Windows.Forms.Label
    Friend WithEvents Accept As System.Windows.Forms.Button
End Class
