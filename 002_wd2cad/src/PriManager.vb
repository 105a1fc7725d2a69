' Lists every block reference in the active drawing that carries DSTP_WD2CAD extended data, and
' lets the user inspect and act on the selected one. Load fills the link grid and tags each row
' with its ObjectId. Entering a row reads that reference's extended data through
' PriSupport.LinkDataEval, fills the detail grid and enables the delete, launch, update and zoom
' actions. Each action reads the ObjectId back from the current row's Tag and opens the reference
' in its own transaction. The IsInit flag keeps row-enter work from running until the first fill
' is done, and the toolbar buttons export whatever the detail grid currently shows.
Imports Teigha.DatabaseServices
Imports IntelliCAD.EditorInput

Public Class PriManager

    ''' <summary>
    ''' Starts True so the RowEnter handler ignores the row events raised while Load fills the grid;
    ''' Load clears it once the fill is done.
    ''' </summary>
    Private IsInit As Boolean = True

    Private Sub LnkGrd_RowEnter(sender As Object, e As DataGridViewCellEventArgs) Handles LnkGrd.RowEnter

        If Not IsInit Then

            ' The detail rows and all four actions are reset first, so a reference whose extended
            ' data cannot be read leaves an empty grid with the actions disabled.
            Me.DatGrd.Rows.Clear()

            Me.OptDel.Enabled = False
            Me.OptRun.Enabled = False
            Me.OptUpd.Enabled = False
            Me.OptZom.Enabled = False

            ' LinkGridFill set the row Tag to the reference's ObjectId, and the Tag moves with the
            ' row when the grid is sorted.
            Dim blkIdt As ObjectId = DirectCast(Me.LnkGrd.Rows(e.RowIndex).Tag, ObjectId)
            Dim dtyArr(7) As Short
            Dim valArr(7) As Object

            Using trxGlb As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction

                Dim curRef As BlockReference = blkIdt.GetObject(OpenMode.ForRead)

                If SupExtEntity.XdataGet(curRef, "DSTP_WD2CAD", dtyArr, valArr) Then

                    Dim lnkDat As AppSupport.LinkDataType = PriSupport.LinkDataEval(valArr)

                    Me.DatGrd.Rows.Add({"Link Name:", lnkDat.LnkNam})
                    Me.DatGrd.Rows.Add({"Stored File:", lnkDat.FilLnk})
                    Me.DatGrd.Rows.Add({"Absolute Path:", IO.Path.GetDirectoryName(lnkDat.FilAct)})
                    Me.DatGrd.Rows.Add({"File Name:", IO.Path.GetFileName(lnkDat.FilAct)})
                    Me.DatGrd.Rows.Add({"Style:", lnkDat.StyNam})
                    Me.DatGrd.Rows.Add({"Scale:", lnkDat.SclFac})

                    ' A name of the form WD2CAD_ followed by a 14-digit stamp is read as year
                    ' (characters 0-3), month (4-5), day (6-7), hour (8-9), minute (10-11) and
                    ' second (12-13) to show a creation time; other names skip this row.
                    If lnkDat.LnkNam.StartsWith("WD2CAD_") Then

                        Dim lnkArr As String() = lnkDat.LnkNam.Split("_"c)
                        Dim lnkYrs As Int32 = CType(lnkArr(1).Substring(0, 4), Int32)
                        Dim lnkMth As Int32 = CType(lnkArr(1).Substring(4, 2), Int32)
                        Dim lnkDay As Int32 = CType(lnkArr(1).Substring(6, 2), Int32)
                        Dim lnkHrs As Int32 = CType(lnkArr(1).Substring(8, 2), Int32)
                        Dim lnkMin As Int32 = CType(lnkArr(1).Substring(10, 2), Int32)
                        Dim lnkSec As Int32 = CType(lnkArr(1).Substring(12, 2), Int32)
                        Dim lnkGen As Date = New Date(lnkYrs, lnkMth, lnkDay, lnkHrs, lnkMin, lnkSec)

                        Me.DatGrd.Rows.Add({"Created:", lnkGen.ToString})

                    End If

                    Me.DatGrd.Rows.Add({"Updated:", lnkDat.OrgDat})

                    ' The file's last-write time is compared with the stored OrgDat, which CDate
                    ' must be able to read as a date; a missing file gives a single notice row in
                    ' place of both comparison rows.
                    If System.IO.File.Exists(lnkDat.FilAct) Then
                        Dim actDat As Date = IO.File.GetLastWriteTime(lnkDat.FilAct)
                        Me.DatGrd.Rows.Add({"File Date:", actDat})
                        Me.DatGrd.Rows.Add({"Difference:", SupExtDateTime.DateDiffWords(CDate(lnkDat.OrgDat), actDat, False)})
                    Else
                        Me.DatGrd.Rows.Add({"Current:", "File Not Found!"})
                    End If

                    Me.DatGrd.Rows.Add({"InsLayer:", curRef.Layer})
                    Me.DatGrd.Rows.Add({"InsColor:", curRef.Color.ToString})
                    Me.DatGrd.Rows.Add({"InsPntX:", curRef.Position.X.ToString("0.00")})
                    Me.DatGrd.Rows.Add({"InsPntY:", curRef.Position.Y.ToString("0.00")})
                    Me.DatGrd.Rows.Add({"InsPntZ:", curRef.Position.Z.ToString("0.00")})
                    Me.DatGrd.Rows.Add({"InsScaleX:", curRef.ScaleFactors.X.ToString("0.00")})
                    Me.DatGrd.Rows.Add({"InsScaleY:", curRef.ScaleFactors.Y.ToString("0.00")})
                    Me.DatGrd.Rows.Add({"InsScaleZ:", curRef.ScaleFactors.Z.ToString("0.00")})
                    ' Rotation is held in radians and is shown in degrees to two places.
                    Me.DatGrd.Rows.Add({"InsRotation:", SupGenDouble.ToDegrees(curRef.Rotation).ToString("0.00")})
                    Me.DatGrd.Rows.Add({"Handle:", curRef.Handle.Value.ToString})

                    Me.OptDel.Enabled = True
                    Me.OptRun.Enabled = True
                    Me.OptUpd.Enabled = True
                    Me.OptZom.Enabled = True

                End If

                ' Nothing is changed here, so committing just ends the read-only transaction.
                trxGlb.Commit()

            End Using

        End If

    End Sub

    Private Sub MainForm_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' Escape also works while a child control has focus, because Load sets KeyPreview.
        If e.KeyCode = Keys.Escape Then Me.Close()

    End Sub

    Private Sub MainForm_Load(sender As Object, e As System.EventArgs) Handles Me.Load

        ' Dark styling follows the active editor's theme and is applied before the grid is filled;
        ' IsInit is cleared last so the row events raised by the fill are ignored.
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt()) Then SupExtControls.SetDark(Me)
        Me.LinkGridFill()
        Me.KeyPreview = True
        Me.IsInit = False

    End Sub

    Private Sub MainForm_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown

        'Do nothing

    End Sub

    Private Sub MainForm_VisibleChanged(sender As Object, e As System.EventArgs) Handles Me.VisibleChanged

        If Me.Visible Then

            Dim isOnScr As Boolean = False

            For Each scrBnd As Screen In Screen.AllScreens()

                ' The whole form rectangle must fit inside one screen's working area, so a form
                ' that straddles two monitors or sits partly off-screen is centred on its parent.
                If scrBnd.WorkingArea.Contains(New Rectangle(Me.Left, Me.Top, Me.Width, Me.Height)) Then
                    isOnScr = True
                    Exit For
                End If

            Next

            If Not isOnScr Then Me.CenterToParent()

        End If

    End Sub

    Private Sub OptDelete_Click(sender As Object, e As System.EventArgs) Handles OptDel.Click

        ' On No nothing is erased, but the frame caption below is still refreshed.
        If MsgBox("Are you sure you want to delete this?", MsgBoxStyle.YesNo, Me.Text) = MsgBoxResult.Yes Then

            Dim blkIdh As ObjectId = DirectCast(Me.LnkGrd.Rows(Me.LnkGrd.CurrentCell.RowIndex).Tag, ObjectId)

            Using trxGlb As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction

                ' The reference is opened for write and erased inside the transaction, and
                ' UpdateScreen then redraws the editor so the removal shows before the grid row
                ' goes.
                Dim curBlk As BlockReference = blkIdh.GetObject(OpenMode.ForWrite)
                curBlk.Erase()
                trxGlb.Commit()

            End Using

            SupExtEditor.ActEdt().UpdateScreen()

            Me.LnkGrd.Rows.RemoveAt(Me.LnkGrd.CurrentCell.RowIndex)
            ' With the last row gone no link is current, so its actions are turned off.
            If Me.LnkGrd.RowCount = 0 Then
                Me.OptDel.Enabled = False
                Me.OptRun.Enabled = False
                Me.OptUpd.Enabled = False
                Me.OptZom.Enabled = False
            End If

        End If

        ' The caption count matches the rows left in the link grid.
        Me.LnkFrm.Text = "Drawing Links (" + Me.LnkGrd.RowCount.ToString + ")"

    End Sub

    Private Sub OptLaunch_Click(sender As Object, e As System.EventArgs) Handles OptRun.Click

        Dim blkIdh As ObjectId = DirectCast(Me.LnkGrd.Rows(Me.LnkGrd.CurrentCell.RowIndex).Tag, ObjectId)

        Using trxGlb As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction

            Dim curRef As BlockReference = blkIdh.GetObject(OpenMode.ForRead)

            ' Only references whose block name starts with WD2CAD, in any letter case, are opened
            ' in Word; for others the button does nothing.
            If curRef.Name.ToUpper.StartsWith("WD2CAD") Then

                Dim wrdPth As String
                Dim dtyArr() As Short = Nothing
                Dim valArr() As Object = Nothing

                If SupExtEntity.XdataGet(curRef, "DSTP_WD2CAD", dtyArr, valArr) Then

                    Dim lnkDat As AppSupport.LinkDataType = PriSupport.LinkDataEval(valArr)

                    Using wrdDrv As New WordComDriver(-1, True)

                        ' The file opened is the resolved absolute path FilAct, not the stored
                        ' link FilLnk shown in the detail grid.
                        wrdPth = lnkDat.FilAct

                        wrdDrv.ShowOpen(wrdPth)

                        wrdDrv.WordOpened = False

                    End Using

                End If

            End If

            trxGlb.Commit()

        End Using

    End Sub

    Private Sub OptZoom_Click(sender As Object, e As System.EventArgs) Handles OptZom.Click

        Dim blkIdh As ObjectId = DirectCast(Me.LnkGrd.Rows(Me.LnkGrd.CurrentCell.RowIndex).Tag, ObjectId)

        Using trxGlb As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction

            Dim curRef As BlockReference = blkIdh.GetObject(OpenMode.ForRead)

            ' The zoom window spans the reference's geometric extents, which cover the drawn
            ' contents of its block.
            SupExtEditor.ZoomWindow(SupExtEditor.ActEdt(), curRef.GeometricExtents.MinPoint, curRef.GeometricExtents.MaxPoint, 0.05F)

            trxGlb.Commit()

        End Using

    End Sub

    Private Sub OptUpdate_Click(sender As Object, e As System.EventArgs) Handles OptUpd.Click

        Dim blkIdh As ObjectId = DirectCast(Me.LnkGrd.Rows(Me.LnkGrd.CurrentCell.RowIndex).Tag, ObjectId)

        ' AppPrcLst is shared through PriSupport, so it is emptied and given only this ObjectId
        ' before UpdateCollection runs; otherwise Ids left from an earlier run would stay in the
        ' list.
        PriSupport.AppPrcLst.Clear() 'Clear data collection
        PriSupport.AppPrcLst.Add(blkIdh) 'Add the current Id
        PriSupport.UpdateCollection()

    End Sub

    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click

        SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), "Manager")

    End Sub

    Private Sub LinkGridFill()

        Me.LnkGrd.Rows.Clear()

        ' The two entries match INSERT entities and the DSTP_WD2CAD application name in extended
        ' data, so only block references that carry link data are selected.
        Dim ftLst As TypedValue() = New TypedValue(1) {}
        Dim ftFil As SelectionFilter

        ftLst.SetValue(New TypedValue(DxfCode.Start, "INSERT"), 0)
        ftLst.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "DSTP_WD2CAD"), 1)
        ftFil = New SelectionFilter(ftLst)

        ' SelectAll scans the whole active drawing without prompting; any status other than OK,
        ' such as when nothing matches, leaves the grid empty and the caption at zero.
        Dim selPrd As PromptSelectionResult = IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.SelectAll(ftFil)
        Dim selLst As List(Of ObjectId)

        If selPrd.Status = PromptStatus.OK Then

            selLst = New List(Of ObjectId)(selPrd.Value.GetObjectIds)

            Using trxGlb As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction

                For Each objIdh As ObjectId In selLst

                    Dim curRef As BlockReference = objIdh.GetObject(OpenMode.ForRead)
                    ' Each row shows the block name, and its Tag keeps the ObjectId that every
                    ' action handler reads back.
                    Dim valIdx As Int32 = Me.LnkGrd.Rows.Add({curRef.Name})
                    Me.LnkGrd.Rows(valIdx).Tag = objIdh

                Next

                trxGlb.Commit()

            End Using

        End If

        ' After the sort by name the current cell is cleared, so no row is selected and the detail
        ' grid stays empty until the user enters a row.
        Me.LnkGrd.Sort(Me.LnkGrd.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
        Me.LnkFrm.Text = "Drawing Links (" + Me.LnkGrd.RowCount.ToString + ")"
        Me.LnkGrd.CurrentCell = Nothing

    End Sub

    ''' <summary>
    ''' Every toolbar button exports the detail grid, so it acts on whichever link was entered last.
    ''' </summary>
    Private Sub TbrCpy_Click(sender As System.Object, e As System.EventArgs) Handles TbrCpy.Click

        SupExtDataGrid.SendToClipboard(Me.DatGrd)

    End Sub

    Private Sub TbrSav_Click(sender As System.Object, e As System.EventArgs) Handles TbrSav.Click

        SupExtDataGrid.SendToFile(Me.DatGrd)

    End Sub

    Private Sub TbrPrt_Click(sender As System.Object, e As System.EventArgs) Handles TbrPrt.Click

        SupExtDataGrid.SendToBrowser(Me.DatGrd)

    End Sub

    Private Sub TbrTbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrTbl.Click

        SupExtDataGrid.SendToTable(Me.DatGrd)

    End Sub

    Private Sub TbrExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrExl.Click

        SupExtDataGrid.SendToExcel(Me.DatGrd, False)

    End Sub

    Private Sub TbrWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrWrd.Click

        SupExtDataGrid.SendToWord(Me.DatGrd, False)

    End Sub

End Class
