' Lists every block reference in the active drawing that carries extended data registered as
' DSTP_WD2CAD, shows the details of the chosen one, and offers delete, open, zoom and update
' actions on it. Each row of the link grid keeps the reference's ObjectId in its Tag, and every
' action reads it back through the current cell and opens the entity in its own transaction on
' ActDbs. Load fills the link grid first and only then clears IsInit, so the row-entry handler
' builds details only after loading. The toolbar export buttons all work on the details grid, not
' on the link list.
#Region "Imports"

Imports AppSupport
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices

Imports SupExtDatabase
Imports SupExtControls
Imports SupExtEditor
Imports SupExtEntity
Imports SupExtDataGrid
Imports SupExtDateTime
Imports SupGenDouble

#End Region

Public Class PriManager

#Region "Private"

#Region "Variables"

''' <summary>
''' Starts True so the RowEnter events raised while rows are added during Load are ignored; Load
''' sets it False once the grid is filled.
''' </summary>
Private IsInit As Boolean = True

#End Region

#Region "Functions"

''' <summary>
''' Rebuilds the link list by selecting all INSERT entities with DSTP_WD2CAD xdata and adding one
''' row per reference, showing its block name. If the selection does not return OK, for instance
''' when nothing matches, the grid stays empty and the caption shows a count of 0.
''' </summary>
Private Sub LinkGridFill()

    LnkGrd.Rows.Clear()

    ' Both filter entries must match, so blocks without this xdata application name are left out.
    Dim tValAry(1) As TypedValue
    tValAry.SetValue(New TypedValue(DxfCode.Start, "INSERT"), 0)
    tValAry.SetValue(New TypedValue(DxfCode.ExtendedDataRegAppName, "DSTP_WD2CAD"), 1)

    Dim SelFil As New SelectionFilter(tValAry)

    Dim ACADEdt As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
    Dim selRes As PromptSelectionResult = ACADEdt.SelectAll(SelFil)
    If selRes.Status = PromptStatus.OK Then

        Dim SelLst As List(Of ObjectId) = New List(Of ObjectId)(selRes.Value.GetObjectIds)

        Using ACADTrn As Transaction = ActDbs.TransactionManager.StartTransaction

            For Each blkID As ObjectId In SelLst
                Dim CurRef As BlockReference = blkID.GetObject(OpenMode.ForRead)

                Dim ValIdx As Integer = LnkGrd.Rows.Add(CurRef.Name)
                ' Storing the ObjectId here lets later handlers reopen the entity directly, and
                ' the id stays with its row when the grid is sorted.
                LnkGrd.Rows(ValIdx).Tag = blkID
            Next blkID

            ACADTrn.Commit()

        End Using

    End If

    ' Sorting happens after all rows are added, and the count in the caption reflects exactly what
    ' was found.
    LnkGrd.Sort(LnkGrd.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
    LnkFrm.Text = "Drawing Links" & " (" & LnkGrd.RowCount.ToString & ")"
    ' Clearing the current cell leaves no link selected, so no details are shown until the user
    ' enters a row.
    LnkGrd.CurrentCell = Nothing

End Sub

#End Region

#Region "Events"

''' <summary>
''' Clears the details and disables the four actions first, then re-enables them only when XdataGet
''' succeeds. A reference without readable link data therefore leaves an empty detail grid and no
''' actions.
''' </summary>
Private Sub LnkGrd_RowEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles LnkGrd.RowEnter

    If IsInit = False Then

        'Determines layout visibility
        DatGrd.Rows.Clear()

        OptDel.Enabled = False
        OptRun.Enabled = False
        OptUpd.Enabled = False
        OptZom.Enabled = False

        Dim SelID As ObjectId = LnkGrd.Rows(e.RowIndex).Tag

        ' Eight-slot arrays receive the xdata type codes and values, which LinkDataEval turns into
        ' a LinkDataType.
        Dim DtyArr(7) As Short
        Dim ValAry(7) As Object

        Using ACADTrn As Transaction = ActDbs.TransactionManager.StartTransaction

            Dim CurRef As BlockReference = SelID.GetObject(OpenMode.ForRead)

            If XdataGet(CurRef, "DSTP_WD2CAD", DtyArr, ValAry) = True Then

                Dim LnkDat As LinkDataType = LinkDataEval(ValAry)

                DatGrd.Rows.Add("Link Name:", LnkDat.LnkNam)
                DatGrd.Rows.Add("Stored File:", LnkDat.FilLnk)
                DatGrd.Rows.Add("Absolute Path:", System.IO.Path.GetDirectoryName(LnkDat.FilAct))
                DatGrd.Rows.Add("File Name:", System.IO.Path.GetFileName(LnkDat.FilAct))
                DatGrd.Rows.Add("Style:", LnkDat.StyNam)
                DatGrd.Rows.Add("Scale:", LnkDat.SclFac)

                ' The text after the first underscore is read as a packed timestamp: characters 0
                ' to 3 are the year, then two digits each for month, day, hour, minute and second.
                ' It must be at least 14 digits long, or the Substring or CInt calls fail.
                If LnkDat.LnkNam.StartsWith("WD2CAD_") = True Then
                    Dim LnkTmp As String() = LnkDat.LnkNam.Split(CChar("_"))

                    Dim dYer As Integer = CInt((LnkTmp(1)).Substring(0, 4))
                    Dim dMon As Integer = CInt((LnkTmp(1)).Substring(4, 2))
                    Dim dDay As Integer = CInt((LnkTmp(1)).Substring(6, 2))
                    Dim dHor As Integer = CInt((LnkTmp(1)).Substring(8, 2))
                    Dim dMin As Integer = CInt((LnkTmp(1)).Substring(10, 2))
                    Dim dSec As Integer = CInt((LnkTmp(1)).Substring(12, 2))

                    Dim crTme As System.DateTime = New System.DateTime(dYer, dMon, dDay, dHor, dMin, dSec)

                    DatGrd.Rows.Add("Created:", crTme.ToString)

                End If

                ' The stored update value is shown as text here but converted with CDate below, so
                ' it must parse as a date whenever the file exists.
                DatGrd.Rows.Add("Updated:", LnkDat.OrgDat)

                ' When the linked file exists, its last write time is shown and compared in words
                ' with the stored update time. Otherwise one "File Not Found!" row replaces both
                ' rows.
                If System.IO.File.Exists(LnkDat.FilAct) = True Then
                    Dim chkDat As System.DateTime = System.IO.File.GetLastWriteTime(LnkDat.FilAct)
                    DatGrd.Rows.Add("File Date:", chkDat)
                    DatGrd.Rows.Add("Difference:", DateDiffWords(CDate(LnkDat.OrgDat), chkDat, False))
                Else
                    DatGrd.Rows.Add("Current:", "File Not Found!")
                End If

                DatGrd.Rows.Add("InsLayer:", CurRef.Layer)
                DatGrd.Rows.Add("InsColor:", CurRef.Color.ToString)
                DatGrd.Rows.Add("InsPntX:", CurRef.Position.X.ToString("0.00"))
                DatGrd.Rows.Add("InsPntY:", CurRef.Position.Y.ToString("0.00"))
                DatGrd.Rows.Add("InsPntZ:", CurRef.Position.Z.ToString("0.00"))
                DatGrd.Rows.Add("InsScaleX:", CurRef.ScaleFactors.X.ToString("0.00"))
                DatGrd.Rows.Add("InsScaleY:", CurRef.ScaleFactors.Y.ToString("0.00"))
                DatGrd.Rows.Add("InsScaleZ:", CurRef.ScaleFactors.Z.ToString("0.00"))
                ' Rotation is held in radians and converted to degrees for display.
                DatGrd.Rows.Add("InsRotation:", ToDegrees(CurRef.Rotation).ToString("0.00"))
                DatGrd.Rows.Add("Handle:", CurRef.Handle.Value.ToString)

                OptDel.Enabled = True
                OptRun.Enabled = True
                OptUpd.Enabled = True
                OptZom.Enabled = True

            End If

            ACADTrn.Commit()

        End Using

    End If

End Sub

''' <summary>
''' Works for any focused control because Load sets KeyPreview, letting the form see Escape first.
''' </summary>
Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
    If e.KeyCode = Keys.Escape Then
        Me.Close()
    End If
End Sub

''' <summary>
''' The order matters: the grid must be filled before IsInit becomes False, or each row added would
''' trigger a details rebuild.
''' </summary>
Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    'Check Interface Theme
    If DarkTheme(ActEdt) = True Then
        SetDark(Me)
    End If

    'Set layout
    LinkGridFill()
    Me.KeyPreview = True
    IsInit = False

End Sub

Private Sub MainForm_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown

End Sub

''' <summary>
''' If the form's rectangle is not wholly inside the working area of any screen, for instance when
''' its position lies partly off every monitor, it is re-centred over its parent.
''' </summary>
Private Sub MainForm_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged

    If Me.Visible = True Then
        Dim FrmVsb As Boolean = False
        For Each scrChk As System.Windows.Forms.Screen In System.Windows.Forms.Screen.AllScreens
            If scrChk.WorkingArea.Contains(New System.Drawing.Rectangle(Me.Left, Me.Top, Me.Width, Me.Height)) = True Then
                FrmVsb = True
                Exit For
            End If
        Next scrChk
        If FrmVsb = False Then
            CenterToParent()
        End If
    End If

End Sub

''' <summary>
''' After confirmation, erases the selected reference inside a write transaction, refreshes the
''' screen, then removes the row at the index read earlier. The caption count is reset whether or
''' not anything was deleted.
''' </summary>
Private Sub OptDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OptDel.Click

    Dim MsgRes As MsgBoxResult = MsgBox("Are you sure you want to delete this?", MsgBoxStyle.YesNo, Me.Text)

    If MsgRes = MsgBoxResult.Yes Then

        Dim SelIdx As Integer = LnkGrd.CurrentCell.RowIndex
        Dim SelID As ObjectId = LnkGrd.Rows(SelIdx).Tag

        Using ACADTrn As Transaction = ActDbs.TransactionManager.StartTransaction

            Dim CurRef As BlockReference = SelID.GetObject(OpenMode.ForWrite)
            CurRef.Erase()

            ACADTrn.Commit()
        End Using
        ActEdt.UpdateScreen()

        LnkGrd.Rows.RemoveAt(SelIdx)
        ' With the last row gone no link is current, so its actions are turned off.
        If LnkGrd.RowCount = 0 Then
            OptDel.Enabled = False
            OptRun.Enabled = False
            OptUpd.Enabled = False
            OptZom.Enabled = False
        End If

    End If

    LnkFrm.Text = "Drawing Links" & " (" & LnkGrd.RowCount.ToString & ")"

End Sub

''' <summary>
''' Only references whose block name starts with WD2CAD, in any letter case, are opened. The linked
''' file is opened in Word through WordComDriver, and WordOpened is cleared before the driver is
''' disposed.
''' </summary>
Private Sub OptLaunch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OptRun.Click

    Dim SelID As ObjectId = LnkGrd.Rows(LnkGrd.CurrentCell.RowIndex).Tag

    Using ACADTrn As Transaction = ActDbs.TransactionManager.StartTransaction

        Dim CurRef As BlockReference = SelID.GetObject(OpenMode.ForRead)
        If CurRef.Name.ToUpper.StartsWith("WD2CAD") = True Then

            Dim DtyArr() As Short = Nothing
            Dim ValAry() As Object = Nothing

            If XdataGet(CurRef, "DSTP_WD2CAD", DtyArr, ValAry) = True Then
                Dim LnkDat As LinkDataType = LinkDataEval(ValAry)
                Using WrdDrv As New WordComDriver(-1, True)
                    WrdDrv.ShowOpen(LnkDat.FilAct)
                    WrdDrv.WordOpened = False
                End Using
            End If

        End If

        ACADTrn.Commit()
    End Using

End Sub

Private Sub OptZoom_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OptZom.Click

    Dim SelID As ObjectId = LnkGrd.Rows(LnkGrd.CurrentCell.RowIndex).Tag

    Using ACADTrn As Transaction = ActDbs.TransactionManager.StartTransaction

        Dim CurRef As BlockReference = SelID.GetObject(OpenMode.ForRead)

        ' Zooms to the reference's bounding box, taken from GeometricExtents while the entity is
        ' open in the transaction.
        ZoomWindow(ActEdt, CurRef.GeometricExtents.MinPoint(), CurRef.GeometricExtents.MaxPoint(), 0.05)

        ACADTrn.Commit()
    End Using

End Sub

''' <summary>
''' The shared AppPrcLst is cleared first, so UpdateCollection receives only the selected link.
''' </summary>
Private Sub OptUpdate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OptUpd.Click

    Dim SelID As ObjectId = LnkGrd.Rows(LnkGrd.CurrentCell.RowIndex).Tag
    AppPrcLst.Clear()
    AppPrcLst.Add(SelID)
    UpdateCollection()

End Sub

Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ShoHlp.Click
    ShowHelp(ActEdt, "Manager")
End Sub

''' <summary>
''' Each toolbar export sends the details grid of the current link, not the list of links.
''' </summary>
Private Sub TbrCpy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbrCpy.Click
    SendToClipboard(DatGrd)
End Sub

Private Sub TbrExl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrExl.Click
    SendToExcel(DatGrd, False)
End Sub

Private Sub TbrPrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrPrt.Click
    SendToBrowser(DatGrd)
End Sub

Private Sub TbrSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrSav.Click
    SendToFile(DatGrd)
End Sub

Private Sub TbrTbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrTbl.Click
    SendToTable(DatGrd)
End Sub

Private Sub TbrWrd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbrWrd.Click
    SendToWord(DatGrd, False)
End Sub

#End Region

#End Region


End Class
