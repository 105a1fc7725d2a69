' Lets the user edit the properties of one selected block reference that links a drawing to a Word
' document: the document path, an area name, a style and a scale. On load it reads the block's
' extended data under the "DSTP_WD2CAD" application name into the form fields. On accept it checks
' that the file exists, then writes the scale and a fresh extended-data record back in a single
' transaction. The shared selection list AppPrcLst must hold exactly one block id when the form
' opens; accept and cancel both reset that list.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports System.IO

Public Class PriProperties

    '------------------------------------------------------------------------------------

    Private IsInit As Boolean = True

    '------------------------------------------------------------------------------------

    Dim FilLnk As New AppSupport.LinkDataType

    '------------------------------------------------------------------------------------

    Private Sub Accept_Click(sender As Object, e As EventArgs) Handles Accept.Click
        ' The text is kept as typed for storage, but a relative path is resolved against the
        ' active drawing's full name so the existence check and the timestamp use a real location.
        Dim FilNam As String = PrcFil.Text
        If IsRelativeName(PrcFil.Text) Then
            FilNam = GetRelativeRev(FullName(ActEdt), PrcFil.Text)
        End If
        If File.Exists(FilNam) Then
            Dim SclVal As Double = ToDouble(SclFac.Text)

            ' The style settings are loaded from the style chosen in the list, looked up among the
            ' "WSS" styles.
            StySet = AppSupport.SettingsRead(AppSupport.FindStyleByName(StyLst.Text, "WSS"))
            Using ActTrn = ActDbs().TransactionManager.StartTransaction()
                Dim PrcBlk = DirectCast(AppPrcLst(0).GetObject(OpenMode.ForWrite), BlockReference)
                ' A uniform scale is applied: a factor of 2 sets X, Y and Z all to 2.
                PrcBlk.ScaleFactors = New Scale3d(SclVal, SclVal, SclVal)
                ' The codes pair one-to-one with the strings: 1001 carries the application name,
                ' then six 1000 strings hold the version, the path as typed (relative or
                ' absolute), the area, the file's last write time, the style name and the raw
                ' scale text.
                XdataSet(PrcBlk, New Short() {
                             1001, 1000, 1000, 1000, 1000, 1000, 1000},
                         New String() {"DSTP_WD2CAD",
                                       "2.0",
                                       PrcFil.Text,
                                       PrcAra.Text,
                                       File.GetLastWriteTime(FilNam).ToString,
                                       StyLst.Text,
                                       SclFac.Text})

                ' Afterwards the list holds only this block's id.
                AppPrcLst.Clear()
                AppPrcLst.Add(PrcBlk.ObjectId)
                ActTrn.Commit()
            End Using
            Close()
        Else
            MsgBox("Designated File Does Not Exist! ", MsgBoxStyle.Exclamation, "WD2CAD Error")
        End If
    End Sub

    '------------------------------------------------------------------------------------

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        ' Clearing the list lets the caller tell a cancel apart from an accept, which leaves one
        ' id in the list.
        AppPrcLst.Clear()
        Close()
    End Sub

    '------------------------------------------------------------------------------------

    Private Sub MainForm_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then Close()
    End Sub

    '------------------------------------------------------------------------------------

    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Fields are filled only when exactly one object is selected. With any other count the
        ' form opens empty.
        If DarkTheme(ActEdt) Then SetDark(Me)

        If AppPrcLst.Count = 1 Then
            Dim ColInt(7) As Short
            Dim ColStr(7) As Object

            For Each StyFil As String In AppSupport.FindStylesAll("WSS")
                StyLst.Items.Add(Path.GetFileNameWithoutExtension(StyFil))
            Next

            Using ActTrn = ActDbs().TransactionManager.StartTransaction()
                Dim PrcBlk = DirectCast(AppPrcLst.Item(0).GetObject(OpenMode.ForRead), BlockReference)
                If XdataGet(PrcBlk, "DSTP_WD2CAD", ColInt, ColStr) Then
                    FilLnk = LinkDataEval(ColStr)
                    PrcFil.Text = FilLnk.FilAct
                    ' Only the five characters of "file:" are removed, so "file:\\server\doc.docx"
                    ' becomes "\\server\doc.docx".
                    If PrcFil.Text.ToLower.StartsWith("file:\\") Then PrcFil.Text = PrcFil.Text.Substring(5)
                    PrcAra.Text = FilLnk.LnkNam
                    ' A stored style that no longer exists among the found styles is ignored, and
                    ' the list keeps its default.
                    If StyLst.Items.Contains(FilLnk.StyNam) Then StyLst.Text = FilLnk.StyNam
                    SclFac.Text = FilLnk.SclFac
                    ' The radio buttons are set to match the stored path form. Their handlers only
                    ' rewrite the path when it is in the other form, so the text is left unchanged
                    ' here.
                    If IsRelativeName(PrcFil.Text) Then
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

    '------------------------------------------------------------------------------------

    Private Sub MainForm_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged

        If Visible Then
            Dim ScnFnd As Boolean = False
            For Each ScnInf As Screen In Screen.AllScreens
                ' Contains needs the whole form rectangle to fit inside a working area. A form
                ' that straddles two monitors, or sits off all of them, is centred on its parent.
                If ScnInf.WorkingArea.Contains(New Rectangle(Left, Top, Width, Height)) Then
                    ScnFnd = True
                    Exit For
                End If
            Next
            If Not ScnFnd Then CenterToParent()
        End If

    End Sub

    '------------------------------------------------------------------------------------

    Private Sub PthAbs_CheckedChanged(sender As Object, e As EventArgs) Handles PthAbs.CheckedChanged
        ' Converting between path forms needs a base path, so nothing happens while the drawing
        ' has not been saved under a name.
        If PthAbs.Checked AndAlso Titled(ActEdt) Then
            If IsRelativeName(PrcFil.Text) Then
                FilLnk.FilAct = GetRelativeRev(FullName(ActEdt), PrcFil.Text)
                FilLnk.FilLnk = FilLnk.FilAct
                PrcFil.Text = FilLnk.FilLnk
            End If
        End If

    End Sub

    '------------------------------------------------------------------------------------

    Private Sub PthRel_CheckedChanged(sender As Object, e As EventArgs) Handles PthRel.CheckedChanged
        If PthRel.Checked AndAlso Titled(ActEdt) Then
            ' The absolute path is kept in FilAct, while FilLnk and the text box get the path
            ' relative to the drawing.
            If Not IsRelativeName(PrcFil.Text) Then
                FilLnk.FilAct = PrcFil.Text
                FilLnk.FilLnk = GetRelativePath(FullName(ActEdt), PrcFil.Text)
                PrcFil.Text = FilLnk.FilLnk
            End If
        End If
    End Sub

    '------------------------------------------------------------------------------------

    Private Sub PrcSel_Click(sender As Object, e As EventArgs) Handles PrcSel.Click
        Using DlgBox = New OpenFileDialog With {.Filter = "Word Document (*.doc*)|*.doc*",
                                                .InitialDirectory = Path.GetDirectoryName(PrcFil.Text),
                                                .RestoreDirectory = True}
            If DlgBox.ShowDialog = DialogResult.OK Then
                PrcFil.Text = DlgBox.FileName
                ' A picked file always has an absolute path, so checking PthAbs only syncs the
                ' button. Its handler finds no relative text to convert.
                PthAbs.Checked = True
            End If
        End Using
    End Sub

    '------------------------------------------------------------------------------------

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, "existprp.htm")
    End Sub

    '------------------------------------------------------------------------------------

End Class
