''' <summary>
''' Lets the user view and change four WD2CAD settings stored under the registry key "Defaults". On
''' load it applies the dark theme if the active editor uses one, then fills the controls from the
''' registry, falling back to a default where a value is absent. Accept writes all four values back
''' and closes the form. The help button opens the page for this dialog.
''' </summary>
Public Class AppDefaults

    Dim ObjKey As String = "Defaults"

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        SupExtRegistry.RegPutValue("WD2CAD", ObjKey, "AleDia", AleDia.Checked)
        SupExtRegistry.RegPutValue("WD2CAD", ObjKey, "UpdOpn", UpdOpn.Checked)
        ' DelTim is stored exactly as typed in the text box, while the other three settings are
        ' stored as check states.
        SupExtRegistry.RegPutValue("WD2CAD", ObjKey, "DelTim", DelTim.Text)
        SupExtRegistry.RegPutValue("WD2CAD", ObjKey, "TogApp", TogApp.Checked)
        Me.Close()
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'check color override
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then SupExtControls.SetDark(Me)
        'Read Registry Values
        AleDia.Checked = SupExtRegistry.RegGetValue("WD2CAD", ObjKey, "AleDia", False)
        UpdOpn.Checked = SupExtRegistry.RegGetValue("WD2CAD", ObjKey, "UpdOpn", True)
        TogApp.Checked = SupExtRegistry.RegGetValue("WD2CAD", ObjKey, "TogApp", False)
        ' When no value has been stored yet, the box shows "0".
        DelTim.Text = SupExtRegistry.RegGetValue("WD2CAD", ObjKey, "DelTim", "0")
    End Sub

    Private Sub MainForm_VisibleChanged(sender As Object, e As System.EventArgs) Handles Me.VisibleChanged
        If Me.Visible = True Then
            Dim OnScreen As Boolean = False
            'Determine if window is visible on standard screen
            For Each MyScreen As Screen In Screen.AllScreens
                ' Contains is true only when the whole window lies inside one screen's working
                ' area, so a window that straddles two monitors also counts as off-screen.
                If MyScreen.WorkingArea.Contains(New Rectangle(Me.Left, Me.Top, Me.Width, Me.Height)) Then
                    OnScreen = True
                    Exit For
                End If
            Next
            ' Recentring happens only when no screen holds the whole window.
            If OnScreen = False Then Me.CenterToParent()
        End If
    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, "defaults.htm")
    End Sub
End Class
