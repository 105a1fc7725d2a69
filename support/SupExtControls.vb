' Controls: the colours of the host's dark theme.
Public Module SupExtControls

    ''' <summary>Gives Ctl and every control inside it the dark theme's colours.</summary>
    Public Sub SetDark(ByVal Ctl As Control)
        ' Recolours a control and, by calling itself for each child, every control nested inside
        ' it: text boxes, combo boxes and list boxes get the darker input colour, all others the
        ' panel colour, and every one light grey text; a grid also gets the colours on its
        ' background, cells and column headers.
        Dim BckCol As Color = Color.FromArgb(59, 68, 83)
        Dim InpCol As Color = Color.FromArgb(33, 40, 48)
        If TypeOf Ctl Is TextBoxBase OrElse TypeOf Ctl Is ComboBox OrElse TypeOf Ctl Is ListBox Then
            Ctl.BackColor = InpCol
        Else
            Ctl.BackColor = BckCol
        End If
        Ctl.ForeColor = Color.Gainsboro
        If TypeOf Ctl Is DataGridView Then
            With CType(Ctl, DataGridView)
                .BackgroundColor = BckCol
                .DefaultCellStyle.BackColor = InpCol
                .DefaultCellStyle.ForeColor = Color.Gainsboro
                .ColumnHeadersDefaultCellStyle.BackColor = BckCol
                .ColumnHeadersDefaultCellStyle.ForeColor = Color.Gainsboro
                ' Without this the grid draws its headers in the system's visual style and ignores
                ' the header colours set above.
                .EnableHeadersVisualStyles = False
            End With
        End If
        For Each SubCtl As Control In Ctl.Controls
            SetDark(SubCtl)
        Next
    End Sub

End Module
