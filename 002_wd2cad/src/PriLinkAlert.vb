''' <summary>
''' Alert form closed by Accept; on load it calls SetDark when ActEdt.DarkTheme is true.
''' </summary>
Public Class PriLinkAlert

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        Me.Close()
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        If ActEdt.DarkTheme Then SetDark(Me)
    End Sub

End Class
