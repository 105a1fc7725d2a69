' A properties dialog for a single selected block reference that carries "DSTP_WD2CAD" extended
' data linking it to a Word document. On load it fills the style list, reads that data into the
' fields and picks the path mode. The relative and absolute options convert the path text against
' the active drawing's full name. Accept checks that the file exists, rescales the block and
' rewrites its data in a transaction. AppPrcLst is the shared input and output: Accept leaves it
' holding only the edited object's id, and Cancel empties it.
Imports Teigha
Imports Teigha.DatabaseServices

Public Class PriProperties
    Dim IsInit As Boolean = True
    ''' <summary>
    ''' Link data parsed from the object at load and then updated by the path option handlers.
    ''' </summary>
    Dim FilLnk As New AppSupport.LinkDataType

    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        Dim FilNam As String = PrcFil.Text

        ' A relative path is resolved only to test that the file exists and to read its timestamp;
        ' ColStr(2) still stores the text as typed.
        If SupGenSystem.IsRelativeName(PrcFil.Text) Then
            FilNam = SupGenSystem.GetRelativeRev(SupExtEditor.FullName(SupExtEditor.ActEdt), PrcFil.Text)
        End If

        If System.IO.File.Exists(FilNam) Then
            ' The single factor is applied equally to X, Y and Z.
            Dim DocFac = SupExtStrings.ToDouble(SclFac.Text)

            StySet = AppSupport.SettingsRead(AppSupport.FindStyleByName(StyLst.Text, "WSS"))

            Using ActTrn = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

                ' Transfer from List to Object Reference
                Dim DocObj As BlockReference = AppPrcLst(0).GetObject(OpenMode.ForWrite)

                ' Apply Scale Factors to Model
                DocObj.ScaleFactors = New Geometry.Scale3d(DocFac, DocFac, DocFac)

                ' Update X-Records
                Dim ColInt(6) As Int16
                ' Seven entries, indices 0 to 6: a 1001 code carrying the application name comes
                ' first, then 1000 string codes for version, path, area, timestamp, style and
                ' scale.
                Dim ColStr(6) As String
                ColInt(0) = 1001 : ColStr(0) = "DSTP_WD2CAD"
                ColInt(1) = 1000 : ColStr(1) = "2.0"
                ColInt(2) = 1000 : ColStr(2) = PrcFil.Text
                ColInt(3) = 1000 : ColStr(3) = PrcAra.Text
                ' Uses the resolved FilNam so the stored time is that of the actual file,
                ' formatted in the current culture.
                ColInt(4) = 1000 : ColStr(4) = System.IO.File.GetLastWriteTime(FilNam).ToString
                ColInt(5) = 1000 : ColStr(5) = StyLst.Text
                ColInt(6) = 1000 : ColStr(6) = SclFac.Text
                SupExtEntity.XdataSet(DocObj, ColInt, ColStr)

                ' The list is replaced with the edited object's id so the calling code can find it
                ' after the form closes.
                AppPrcLst.Clear()
                AppPrcLst.Add(DocObj.ObjectId)

                ' Without the commit, the scale and data changes are discarded when the Using
                ' block disposes the transaction.
                ActTrn.Commit()

            End Using

            Close()
        Else
            ' The form stays open so the path can be corrected.
            MsgBox("Designated File Does Not Exist! ", MsgBoxStyle.Exclamation, "WD2CAD Error")
        End If
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        ' Emptying the list tells the caller that nothing was accepted.
        AppPrcLst.Clear()
        Close()
    End Sub

    ' Escape Key to Close
    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Unlike Cancel, Escape leaves AppPrcLst unchanged; it fires even when a control has focus
        ' because KeyPreview is set in Load.
        If e.KeyCode = Keys.Escape Then Close()
    End Sub

    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then SupExtControls.SetDark(Me)

        ' Fields are filled only when exactly one object is selected.
        If AppPrcLst.Count = 1 Then
            Dim ColInt(7) As Int16
            Dim ColStr(7) As Object

            ' Populate Style Combo
            For Each StyFil As String In AppSupport.FindStylesAll("WSS")
                StyLst.Items.Add(System.IO.Path.GetFileNameWithoutExtension(StyFil))
            Next

            Using ActTrn = SupExtDatabase.ActDbs.TransactionManager.StartTransaction

                ' Transfer from List to Object Reference
                Dim DocObj As BlockReference = AppPrcLst(0).GetObject(OpenMode.ForRead)

                ' Returns False when the object has no DSTP_WD2CAD data, and the form then reports
                ' this and closes.
                If SupExtEntity.XdataGet(DocObj, "DSTP_WD2CAD", ColInt, ColStr) Then

                    FilLnk = LinkDataEval(ColStr)

                    PrcFil.Text = FilLnk.FilAct
                    ' Removing five characters keeps the backslashes, so
                    ' "file:\\server\share\a.docx" becomes "\\server\share\a.docx".
                    If PrcFil.Text.ToLower.StartsWith("file:\\") Then PrcFil.Text = PrcFil.Text.Substring(5)
                    PrcAra.Text = FilLnk.LnkNam

                    ' Works only because the combo was filled first; an unlisted style leaves the
                    ' combo as it was.
                    If StyLst.Items.Contains(FilLnk.StyNam) Then StyLst.Text = FilLnk.StyNam
                    SclFac.Text = FilLnk.SclFac

                    ' Setting Checked raises the option handlers, but their conditions skip
                    ' conversion because the path form already matches.
                    If SupGenSystem.IsRelativeName(PrcFil.Text) Then
                        PthRel.Checked = True
                    Else
                        PthAbs.Checked = True
                    End If

                    Cancel.Focus()

                Else
                    MsgBox("Selected object does not appear to be an WD2CAD object. ", MsgBoxStyle.Exclamation, "WD2CAD Error")
                    Close()

                End If

                ActTrn.Commit()

            End Using

        End If

        KeyPreview = True
        IsInit = False

    End Sub

    Private Sub MainForm_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Visible Then
            Dim ScnFnd As Boolean = False

            For Each Scr As Screen In Screen.AllScreens
                ' The whole form must fit within one screen's working area; otherwise it is
                ' recentred on its parent.
                If Scr.WorkingArea.Contains(New Rectangle(Left, Top, Width, Height)) Then
                    ScnFnd = True
                    Exit For
                End If
            Next

            If Not ScnFnd Then CenterToParent()
        End If
    End Sub

    Private Sub PthAbs_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PthAbs.CheckedChanged
        ' Conversion needs a saved drawing, because Titled must be true for there to be a full
        ' name to resolve against.
        If PthAbs.Checked AndAlso SupExtEditor.Titled(SupExtEditor.ActEdt) AndAlso SupGenSystem.IsRelativeName(PrcFil.Text) Then
            FilLnk.FilAct = SupGenSystem.GetRelativeRev(SupExtEditor.FullName(SupExtEditor.ActEdt), PrcFil.Text)
            FilLnk.FilLnk = FilLnk.FilAct
            PrcFil.Text = FilLnk.FilLnk
        End If
    End Sub

    Private Sub PthRel_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PthRel.CheckedChanged
        If PthRel.Checked AndAlso SupExtEditor.Titled(SupExtEditor.ActEdt) AndAlso Not SupGenSystem.IsRelativeName(PrcFil.Text) Then
            FilLnk.FilAct = PrcFil.Text
            ' FilAct keeps the absolute path, while FilLnk and the text box get the relative form.
            FilLnk.FilLnk = SupGenSystem.GetRelativePath(SupExtEditor.FullName(SupExtEditor.ActEdt), PrcFil.Text)
            PrcFil.Text = FilLnk.FilLnk
        End If
    End Sub

    Private Sub PrcSel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrcSel.Click
        Using OpeDlg As New OpenFileDialog
            OpeDlg.Filter = "Word Document (*.doc*)|*.doc*"
            OpeDlg.InitialDirectory = IO.Path.GetDirectoryName(PrcFil.Text)
            OpeDlg.RestoreDirectory = True

            If OpeDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                PrcFil.Text = OpeDlg.FileName
                ' A chosen file is always absolute, so this switches the mode without triggering
                ' any conversion.
                PthAbs.Checked = True
            End If
        End Using

    End Sub

    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, "existprp.htm")
    End Sub

End Class
