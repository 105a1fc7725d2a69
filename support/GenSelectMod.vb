' A small list to pick from, of its own.
Public Module GenSelectMod

    ''' <summary>
    ''' Offers Items in a list titled Title over the host window; the picked item, or with Multi
    ''' the picked items joined by ";", and "" when cancelled or nothing is picked.
    ''' </summary>
    Public Function SelectItem(ByVal Title As String, ByVal Items As List(Of String), ByVal Multi As Boolean) As String
        Using ItmLst As New ListBox
            ItmLst.Name = "ItmLst"
            ItmLst.SelectionMode = If(Multi, SelectionMode.MultiExtended, SelectionMode.One)
            ItmLst.Items.AddRange(Items.ToArray)
            ItmLst.Size = New Size(280, 240)
            If Not SupGenForms.DialogOk(Title, ItmLst, SupGenForms.Center(SupExtEditor.WindowsRect(SupExtEditor.ActEdt))) Then Return ""
            Return String.Join(";", ItmLst.SelectedItems.Cast(Of String))
        End Using
    End Function

End Module
