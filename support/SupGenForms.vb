' Forms: where to place them, and the small dialogs of GenInputMod and GenSelectMod.
#If ACAD Then
Imports CadApp = Autodesk.AutoCAD.ApplicationServices.Application
#ElseIf ICAD Then
Imports CadApp = IntelliCAD.ApplicationServices.Application
#Else
Imports CadApp = Bricscad.ApplicationServices.Application
#End If

Public Module SupGenForms

    Public Function Center(ByVal Rct As Rectangle) As Point
        Return New Point(Rct.Left + Rct.Width \ 2, Rct.Top + Rct.Height \ 2)
    End Function

    ''' <summary>
    ''' Shows a dialog of its own, titled Title, around the control BodCtl, with OK and Cancel
    ''' below it, centred on Pos; True when it was closed with OK.
    ''' </summary>
    Friend Function DialogOk(ByVal Title As String, ByVal BodCtl As Control, ByVal Pos As Point) As Boolean
        Using DlgFrm As New Form, BtnPnl As New FlowLayoutPanel, BtnOky As New Button, BtnCan As New Button
            BtnOky.Name = "Accept" : BtnOky.Text = "OK" : BtnOky.DialogResult = DialogResult.OK
            BtnCan.Name = "Cancel" : BtnCan.Text = "Cancel" : BtnCan.DialogResult = DialogResult.Cancel
            BtnPnl.FlowDirection = FlowDirection.RightToLeft
            BtnPnl.Dock = DockStyle.Bottom
            BtnPnl.Height = BtnOky.Height + 12
            BtnPnl.Controls.AddRange({BtnCan, BtnOky})
            BodCtl.Dock = DockStyle.Fill
            With DlgFrm
                .Text = Title
                .FormBorderStyle = FormBorderStyle.FixedDialog
                .MinimizeBox = False : .MaximizeBox = False : .ShowInTaskbar = False
                .ClientSize = New Size(Math.Max(BodCtl.Width, 280), BodCtl.Height + BtnPnl.Height)
                .Controls.Add(BodCtl)
                .Controls.Add(BtnPnl)
                .AcceptButton = BtnOky : .CancelButton = BtnCan
                .StartPosition = FormStartPosition.Manual
                .Location = New Point(Pos.X - .Width \ 2, Pos.Y - .Height \ 2)
            End With
            CadApp.ShowModalDialog(DlgFrm)
            ' Taken out before the dialog is disposed, so the caller can still read it.
            DlgFrm.Controls.Remove(BodCtl)
            Return DlgFrm.DialogResult = DialogResult.OK
        End Using
    End Function

End Module
