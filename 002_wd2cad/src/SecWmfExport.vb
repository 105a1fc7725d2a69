''' <summary>
''' Asks the user to pick text and mtext entities, writes them to a temporary WMF file and passes
''' that file to Word through a COM driver, using the scales and rotation entered on the form.
''' Accept runs the whole path in order: filter, selection prompt, export inside a transaction,
''' insertion into Word, deletion of the file, then closing the form. Load applies the dark theme
''' when the editor uses one. It also turns on key preview so that Escape reaches the KeyDown
''' handler. VisibleChanged re-centres the form when it lies outside every screen's working area.
''' </summary>
Public Class SecWmfExport
    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        'Create the selection filter for the desired object types
        Dim FltLst As New List(Of Teigha.DatabaseServices.TypedValue)
        ' Group code 0 filters on the entity type, and the comma-separated list matches either
        ' type.
        FltLst.Add(New Teigha.DatabaseServices.TypedValue(0, "TEXT,MTEXT"))
        SupExtEditor.EchoString(SupExtEditor.ActEdt, "DS> Select a Rectangular Array of Text/Mtext ...", True)

        Dim EdtFlt As IntelliCAD.EditorInput.SelectionFilter = New IntelliCAD.EditorInput.SelectionFilter(FltLst.ToArray)
        Dim SsGet As IntelliCAD.EditorInput.PromptSelectionResult = SupExtEditor.ActEdt.GetSelection(EdtFlt)
        If SsGet.Status = IntelliCAD.EditorInput.PromptStatus.OK Then
            ' The name is fixed, so each export overwrites the file left by the previous one.
            Dim WmfFil As String = IO.Path.GetTempPath & "\tempfile.wmf"
            'Export the WMF and insert into the document
            Using LclTrn As Teigha.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
                If GenMetafile.ExportWMF(New List(Of Teigha.DatabaseServices.ObjectId)(SsGet.Value.GetObjectIds), WmfFil, True) Then
                    Using WrdCom As WordComDriver = New WordComDriver(0, True)
                        If WrdCom.Connected Then
                            ' A scale box that holds no number gives a scale of 0.
                            WrdCom.AddMetafile(WmfFil, VerScl.Text.ToDouble(), HorScl.Text.ToDouble(), RotAng.Value)
                        Else
                            SupExtEditor.EchoString(SupExtEditor.ActEdt, WrdCom.LastError, True)
                            MsgBox("Word Does Not Appear Ready", MsgBoxStyle.Exclamation, "WD2CAD Error")
                        End If
                    End Using
                End If
                ' The commit runs whether or not the export succeeded.
                LclTrn.Commit()
            End Using
            ' The file is deleted even after a failed export, because File.Delete does not throw
            ' when the file is missing.
            System.IO.File.Delete(WmfFil)
        End If
        ' The form closes on every outcome, including a cancelled selection.
        Close()
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        Close()
    End Sub

    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then SupExtControls.SetDark(Me)
        Me.KeyPreview = True
    End Sub

    Private Sub MainForm_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Me.Visible Then
            Dim isOnScreen As Boolean = False
            For Each scr As Screen In Screen.AllScreens
                ' The whole form must fit inside one screen's working area, so a form that
                ' straddles two monitors counts as off-screen and is centred.
                If scr.WorkingArea.Contains(New Rectangle(Me.Left, Me.Top, Me.Width, Me.Height)) Then
                    isOnScreen = True
                    Exit For
                End If
            Next
            If isOnScreen = False Then
                Me.CenterToParent()
            End If
        End If
    End Sub

    Private Sub HelpShow_Click(sender As Object, e As EventArgs) Handles HelpShow.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, "dwgexport.htm")
    End Sub
End Class
