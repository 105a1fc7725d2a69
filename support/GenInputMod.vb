' A small input box of its own.
Public Module GenInputMod

    ''' <summary>
    ''' Asks for a text under Prompt in a dialog titled Title and centred on Pos, with DefVal filled
    ''' in; the typed text, or "" when cancelled.
    ''' </summary>
    Public Function InputWindow(ByVal Prompt As String, ByVal Title As String, ByVal DefVal As String, ByVal Pos As Point) As String
        Using InpPnl As New Panel, InpLbl As New Label, InpTxt As New TextBox
            InpLbl.Text = Prompt
            InpLbl.SetBounds(8, 8, 330, 48)
            InpTxt.Name = "InpTxt"
            InpTxt.Text = DefVal
            InpTxt.SetBounds(8, 60, 330, InpTxt.Height)
            InpPnl.Size = New Size(346, 90)
            InpPnl.Controls.AddRange({InpLbl, InpTxt})
            Return If(SupGenForms.DialogOk(Title, InpPnl, Pos), InpTxt.Text, "")
        End Using
    End Function

End Module
