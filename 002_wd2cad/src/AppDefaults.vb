''' <summary>
''' Dialog that fills four checkbox and text settings from the registry under the WD2CAD key when it
''' loads, writes them back only when Accept is clicked, and recenters itself over its parent if it
''' opens outside every screen.
''' </summary>
Public Class AppDefaults

    ''' <summary>
    ''' Subkey shared by load and save, so each value is read back from where Accept wrote it.
    ''' </summary>
    Private ObjKey As String = "Defaults"

    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click

        ' Closing the dialog any other way discards edits; DelTim is saved as typed, without
        ' checking that it is a number.
        Call RegPutValue("WD2CAD", ObjKey, "AleDia", AleDia.Checked)
        Call RegPutValue("WD2CAD", ObjKey, "UpdOpn", UpdOpn.Checked)
        Call RegPutValue("WD2CAD", ObjKey, "DelTim", DelTim.Text)
        Call RegPutValue("WD2CAD", ObjKey, "TogApp", TogApp.Checked)

        Me.Close()

    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If (DarkTheme(ActEdt)) Then

            Call SetDark(Me)

        End If

        ' SHOW DIALOG FLAG.

        AleDia.Checked = CBool(RegGetValue("WD2CAD", ObjKey, "AleDia", False))
        ' Missing entries fall back to these defaults.
        UpdOpn.Checked = CBool(RegGetValue("WD2CAD", ObjKey, "UpdOpn", True))
        TogApp.Checked = CBool(RegGetValue("WD2CAD", ObjKey, "TogApp", False))
        DelTim.Text = CStr(RegGetValue("WD2CAD", ObjKey, "DelTim", "0"))

    End Sub

    Private Sub MainForm_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged

        ' CHECK TO ENSURE THE DIALOG BOX IS NOT DISPLAYED OFF-SCREEN.

        Dim InBnds As Boolean

        If (Me.Visible) Then

            InBnds = False

            For Each Bnd As Screen In Screen.AllScreens
                ' The whole window must fit inside one screen's working area, so a window
                ' straddling two monitors is also recentered.
                If (Bnd.WorkingArea.Contains(New Rectangle(Me.Left, Me.Top, Me.Width, Me.Height))) Then
                    InBnds = True
                    Exit For
                End If
            Next Bnd

            If (Not InBnds) Then
                Me.CenterToParent()
            End If

        End If

    End Sub

    Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, "defaults.htm")
    End Sub
End Class
