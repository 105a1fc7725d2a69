''' <summary>
''' This form builds a drawing list, scans it for WD2CAD link blocks whose source files are newer
''' than the date stored in the block's XData, and reopens and saves the checked results. PrcAct is
''' True only while a search runs.
''' </summary>
Public Class PriDwgUpdate
    ' Module Level Wide Process Action Variable
    Dim PrcAct As Boolean

    ' Folder Clear Button - AddClr
    Private Sub AddClr_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles AddClr.Click

        ' Clear Source List
        SrcLst.Items.Clear()

    End Sub

    ' Additional External Drawings Button - AddFil
    Private Sub AddFil_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles AddFil.Click

        ' Create OpenFileDialog
        Using FilBrw As New OpenFileDialog

            ' Set Properties
            FilBrw.Filter = "CAD Drawing Files (*.dwg)|*.dwg"
            FilBrw.Title = "Select Drawing Files"
            ' Several drawings can be picked at once, and each one goes through the duplicate
            ' check below.
            FilBrw.Multiselect = True

            ' Show Dialog and Retrieve Selection
            If FilBrw.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Dim ChkFil As String
                ' The duplicate check is an exact string match, so the same path written with
                ' different case is added again.
                For Each ChkFil In FilBrw.FileNames
                    ' Add Files
                    If Not SrcLst.Items.Contains(ChkFil) Then SrcLst.Items.Add(ChkFil)
                Next
            End If

        End Using

    End Sub

    ' Folder Path Browse Button - AddFol
    Private Sub AddFol_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles AddFol.Click

        ' Create FolderBrowserDialog
        Using FldBrw As New FolderBrowserDialog

            ' Set Properties
            FldBrw.Description = "Select Folder to Scan"
            ' Only existing folders can be picked.
            FldBrw.ShowNewFolderButton = False
            Dim FldRes As DialogResult = FldBrw.ShowDialog()

            ' Folder Browse
            If FldRes = Windows.Forms.DialogResult.OK Then

                ' Declarations
                Dim DrwLst() As String
                Dim ChkFil As String

                ' Retrieve Folder Path
                Dim ChkPth As String = FldBrw.SelectedPath

                ' Capture File List
                Try
                    If Not IncSub.Checked Then
                        ' Only the chosen folder is searched when Search Subfolders is cleared.
                        DrwLst = System.IO.Directory.GetFiles(ChkPth, "*.dwg", IO.SearchOption.TopDirectoryOnly)
                    Else
                        ' All nested folders are searched when Search Subfolders is checked.
                        DrwLst = System.IO.Directory.GetFiles(ChkPth, "*.dwg", IO.SearchOption.AllDirectories)
                    End If
                Catch
                    ' Display Message
                    ' A folder or subfolder that cannot be read adds no files.
                    MsgBox("Error Reading Folder!", vbExclamation)
                    Exit Sub
                End Try

                ' Add Found Files to ListBox
                For Each ChkFil In DrwLst
                    ' Add Files
                    If Not SrcLst.Items.Contains(ChkFil) Then SrcLst.Items.Add(ChkFil)
                Next

            End If

        End Using

    End Sub

    ' Import Source Button - AddLst
    Private Sub AddLst_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles AddLst.Click

        ' File Dialog
        Using LstDlg As New OpenFileDialog

            ' Set Properties
            LstDlg.Title = "Select Data Source"
            ' The filter and title match AddSav, so a saved list can be read back here.
            LstDlg.Filter = "File Name List (*.txt)|*.txt|All files (*.*)|*.*"
            LstDlg.RestoreDirectory = True

            ' Browse Dialog
            If LstDlg.ShowDialog() <> DialogResult.OK Then Exit Sub

            ' Open Import File
            Try

                ' Open File
                Using LstFil As New System.IO.StreamReader(LstDlg.FileName)

                    ' Parse File
                    Dim NxtWrd As String
                    ' The loop condition is tested after the body, so the final ReadLine result of
                    ' Nothing still passes through the body. In VB, Nothing = "" is True, so both
                    ' blank lines and end of file are skipped.
                    Do
                        ' Read Next Line
                        NxtWrd = LstFil.ReadLine

                        ' Check for New File
                        If Not NxtWrd = "" Then

                            ' Add Path to Bare File Names
                            If InStr(NxtWrd, IO.Path.DirectorySeparatorChar) = 0 Then NxtWrd = IO.Path.GetDirectoryName(LstDlg.FileName) & "\" & NxtWrd

                            ' Add Source File
                            If Not SrcLst.Items.Contains(NxtWrd) Then SrcLst.Items.Add(NxtWrd)

                        End If

                    Loop While Not NxtWrd Is Nothing

                    ' Close File
                    LstFil.Close()

                End Using

            Catch

                ' Display Message
                MsgBox("Error Reading File!", vbExclamation)

            End Try

        End Using

    End Sub

    ' Save List Button - AddSav
    Private Sub AddSav_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles AddSav.Click

        ' File Dialog
        Using SavDlg As New SaveFileDialog

            ' Set Properties
            SavDlg.Title = "Create Data File"
            ' The filter matches AddLst's dialog.
            SavDlg.Filter = "File Name List (*.txt)|*.txt|All files (*.*)|*.*"
            SavDlg.RestoreDirectory = True

            ' Browse Dialog
            If SavDlg.ShowDialog() <> DialogResult.OK Then Exit Sub

            ' Save Data Table
            Try

                ' Open Export File
                Using FilOut As New System.IO.StreamWriter(SavDlg.FileName)

                    ' Write Each Line
                    Dim RowCnt As Short
                    For RowCnt = 0 To SrcLst.Items.Count - 1
                        ' The file holds one path per line, which is the format AddLst reads.
                        FilOut.WriteLine(SrcLst.Items(RowCnt))
                    Next

                    ' Close File
                    FilOut.Close()

                End Using

            Catch

                ' Display Generic Error Message
                MsgBox("Error Creating File!", vbExclamation)

            End Try

        End Using

    End Sub

    ' Validate Files Internals and Process
    Private Sub DoProcess()

        ' Verify ListBox Contents
        If SrcLst.Items.Count < 1 Then Exit Sub

        ' Update Cursor
        Cursor = Cursors.WaitCursor

        ' Initialize Progress Indicator
        ProBar.Value = 0
        ProLbl.Text = "0%"

        ' Pause Processing for Cancel
        DoEvents()

        ' Set Add Break
        Dim ItmAdd As Boolean

        ' Declarations
        Dim PrsCnt As Short = 0
        ' Each pass first checks PrcAct. A Stop click handled during DoEvents clears it, so the
        ' search ends only after the current drawing is finished.
        Dim FndDrw As String

        ' Copy List
        ' A copy is walked, as Clear and the Add buttons still run during the DoEvents pauses.
        Dim DrwArr() As String = SrcLst.Items.Cast(Of String).ToArray()

        ' Process List
        For Each FndDrw In DrwArr

            ' Set Add Switch
            ItmAdd = False

            ' Halt Processing
            If Not PrcAct Then Exit For

            ' Update Progress Title
            PrcFrm.Text = "Processing [" & IO.Path.GetFileName(FndDrw) & "]"

            ' Read Drawing
            Try

                ' Check Compatibility
                If SupExtEditor.DwgVersInt(FndDrw) > SupExtEditor.DwgVersMax() Then

                    ' Report Incompatible Drawing
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "[" & _
                            IO.Path.GetFileName(FndDrw) & "] Incompatible Drawing!", True)

                Else

                    ' Check File in Database
                    Using ReaDb As New Autodesk.AutoCAD.DatabaseServices.Database(False, True)

                        ' Read
                        Using ExtTrn As Autodesk.AutoCAD.DatabaseServices.Transaction = _
                                ReaDb.TransactionManager.StartTransaction

                            ' Read DwgFile into Database Variable
                            ReaDb.ReadDwgFile(FndDrw, IO.FileShare.ReadWrite, False, Nothing)

                            ' Open the Block Table
                            Using DwgBlkTbl As Autodesk.AutoCAD.DatabaseServices.BlockTable = _
                                    ReaDb.BlockTableId.GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

                                ' Declarations
                                Dim BtrID As Autodesk.AutoCAD.DatabaseServices.ObjectId
                                ' One outdated link is enough. Exit For leaves the entity loop, and
                                ' the ItmAdd test at the top of the layout loop then leaves that loop
                                ' too.
                                Dim BtrRcd As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord
                                Dim EntObj As Autodesk.AutoCAD.DatabaseServices.ObjectId
                                Dim DrwEnt As Autodesk.AutoCAD.DatabaseServices.Entity
                                Dim BlkRef As Autodesk.AutoCAD.DatabaseServices.BlockReference
                                Dim BlkRec As Autodesk.AutoCAD.DatabaseServices.BlockTableRecord

                                ' Open the each layout BlockTableRecord
                                For Each BtrID In DwgBlkTbl

                                    ' Check Break Switch
                                    If ItmAdd Then Exit For

                                    ' Open
                                    BtrRcd = ExtTrn.GetObject(BtrID, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

                                    ' Check BlockTableRecord is a Layout
                                    If Not BtrRcd.IsLayout Then Continue For

                                    ' Open each Entity in BlockTableRecord
                                    For Each EntObj In BtrRcd

                                        ' Open Drawing Entity
                                        DrwEnt = ExtTrn.GetObject(EntObj, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)

                                        ' Check Entity is a Block Reference
                                        If TypeOf DrwEnt Is Autodesk.AutoCAD.DatabaseServices.BlockReference Then

                                            ' Retrieve Block Reference
                                            BlkRef = DrwEnt

                                            ' Check for WD2CAD Detail Link Block
                                            BlkRec = ExtTrn.GetObject(BlkRef.BlockTableRecord, _
                                                    Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                                            ' Only block definitions whose names begin with WD2CAD_
                                            ' are checked. The match is case-sensitive.
                                            If Not BlkRec.Name.StartsWith("WD2CAD_") Then Continue For

                                            ' Get XData
                                            Using DrwDat As Autodesk.AutoCAD.DatabaseServices.ResultBuffer = DrwEnt.XData

                                                ' Check AttData
                                                If Not DrwDat Is Nothing Then

                                                    ' Copy Result Buffer to Array
                                                    Dim AttDat As New List(Of String)
                                                    ' Every XData value is converted to a string in
                                                    ' order, including the leading application name, so
                                                    ' the indexes below count from that name.
                                                    Dim ChkDat As Autodesk.AutoCAD.DatabaseServices.TypedValue
                                                    For Each ChkDat In DrwDat
                                                        AttDat.Add(ChkDat.Value.ToString)
                                                    Next

                                                    ' Capture Values
                                                    Dim SrcFil As String = ""
                                                    ' SavDat is filled by VB string-to-date conversion
                                                    ' from the stored XData text.
                                                    Dim SavDat As DateTime
                                                    ' The first value names the writing application and
                                                    ' the second its format version. Version 1.0 keeps
                                                    ' the save date at index 3 and version 2.0 keeps it
                                                    ' at index 4, with the source file at index 2 in
                                                    ' both. Any other name or version leaves SrcFil
                                                    ' empty, so the File.Exists test below skips the
                                                    ' block.
                                                    Select Case AttDat(0)
                                                        Case "DSTP_WD2CAD"
                                                            Select Case AttDat(1)
                                                                Case "1.0"
                                                                    SrcFil = AttDat(2)
                                                                    SavDat = AttDat(3)
                                                                Case "2.0"
                                                                    SrcFil = AttDat(2)
                                                                    SavDat = AttDat(4)
                                                            End Select
                                                    End Select
                                                    ' A relative path is seen from the drawing that holds it.
                                                    If IsRelativeName(SrcFil) Then SrcFil = GetRelativeRev(FndDrw, SrcFil)

                                                    ' Check Data
                                                    If IO.File.Exists(SrcFil) Then

                                                        ' Read Saved File Time
                                                        Dim FleDat As DateTime = FileDateTime(SrcFil)

                                                        ' Calculate Age
                                                        Dim NewDif As Long = DateDiff("n", SavDat, FleDat)

                                                        ' Compare Date Differences
                                                        If NewDif > 0 Then

                                                            ' Set Add Switch
                                                            ItmAdd = True

                                                            ' Close Open Item
                                                            Exit For

                                                        End If

                                                    End If

                                                End If

                                            End Using

                                        End If

                                    Next
                                Next
                            End Using

                        End Using

                    End Using

                End If

            Catch

                ' Report Unreadable Drawing
                ' A missing, locked or corrupt drawing is not listed and still counts toward progress.
                SupExtEditor.EchoString(SupExtEditor.ActEdt, "[" & _
                        IO.Path.GetFileName(FndDrw) & "] Error Reading Drawing!", True)

            End Try

            ' Add Item to ListBox
            If ItmAdd Then
                ' Add Item
                ResLst.Items.Add(FndDrw)

                ' Set Auto Selection
                ResLst.SetItemChecked(ResLst.Items.Count - 1, True)
            End If

            ' Increment Indicator
            PrsCnt += 1

            ' Update Progress
            Dim PrcPct As Short = CInt(PrsCnt / DrwArr.Length * 100)

            ' Update Progress Indicator
            ProBar.Value = PrcPct
            ' CInt rounds the percentage, giving a value from 0 to 100 that fits the bar's default
            ' range. With 3 drawings the steps are 33, 67 and 100.
            ProLbl.Text = PrcPct.ToString & "%"

            ' Pause Processing
            DoEvents()

        Next

        ' Update Progress Indicator
        ProBar.Value = 100
        ' The bar is forced to 100% even when the search was stopped early.
        ProLbl.Text = "100%"

        ' Reset Cursor
        Cursor = Cursors.Default

        ' Pause Processing
        DoEvents()

    End Sub

    ' Help Button - ShoHlp
    Private Sub ShoHlp_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles ShoHlp.Click

        ' Show Help
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, "cdwgupdate.htm")

    End Sub

    ' Theme Form
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Check Theme
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then SupExtControls.SetDark(Me)

        ' Apply Title
        Me.Text = My.Application.Info.AssemblyName & " Drawing Update"

    End Sub

    ' Form Visibility Changed
    Private Sub MainForm_VisibleChanged(ByVal sender As Object, _
            ByVal e As System.EventArgs) Handles Me.VisibleChanged

        ' Recenter to Parent if Offscreen
        If Me.Visible Then
            ' The window keeps its position only if some screen's working area holds the whole
            ' window. A window straddling two monitors is recentered.
            Dim WndFlg As Boolean = False
            Dim Scr As Screen
            For Each Scr In Screen.AllScreens
                ' Check Each Screen
                If Scr.WorkingArea.Contains(New Rectangle(Me.Left, _
                        Me.Top, Me.Width, Me.Height)) Then WndFlg = True : Exit For
            Next
            ' Center to Parent
            If Not WndFlg Then Me.CenterToParent()
        End If

    End Sub

    ' Start Search Button - StaStp
    Private Sub StaStp_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles StaStp.Click

        ' Toggle Processing
        If Not PrcAct Then

            ' Clear ResLst
            ResLst.Items.Clear()

            ' Toggle Button
            StaStp.Text = "Stop Search"

            ' Set to Processing Mode
            PrcAct = True

            ' Start Process
            DoProcess()

            ' Toggle Button
            StaStp.Text = "Start Search"

            ' Update PrcFrm Text
            PrcFrm.Text = "Processing"

            ' Set to Processing Mode
            PrcAct = False

        Else

            ' Toggle Button
            StaStp.Text = "Start Search"

            ' Update PrcFrm Text
            PrcFrm.Text = "Processing"

            ' Force Exit from Process
            PrcAct = False

        End If

    End Sub

    ' Copy to Clipboard Button - CpyClp
    Private Sub CpyClp_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles CpyClp.Click

        ' Test that List is Not Empty
        If ResLst.Items.Count <= 0 Then Exit Sub

        ' Declare Clipboard String
        Dim ClpTxt As String = ""

        ' Construct Clipboard Text
        Dim LstTxt As String
        ' All result entries are copied, checked or not. They are joined with CRLF and no newline
        ' follows the last one.
        For Each LstTxt In ResLst.Items
            ClpTxt &= IIf(ClpTxt.Length > 0, vbCrLf, "")
            ClpTxt &= LstTxt
        Next

        ' Copy to Clipboard
        Clipboard.SetText(ClpTxt)

    End Sub

    ' Update All Button - UpdRes
    Private Sub UpdRes_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles UpdRes.Click

        ' Test that List is Not Empty
        If ResLst.CheckedItems.Count <= 0 Then Exit Sub

        ' Update Cursor
        Cursor = Cursors.WaitCursor

        ' Initialize Progress Indicator
        ProBar.Value = 0
        ProLbl.Text = "0%"

        ' Pause Processing for Cancel
        DoEvents()

        ' Create Instance for AcadApp
        Dim AcdApp As Object = CreateObject(SupExtEditor.ComAppString(SupExtEditor.ActEdt))
        ' This is a late-bound COM instance that stays hidden while the checked drawings are
        ' opened and saved.
        AcdApp.Visible = False

        ' Declarations
        Dim PrsItm As Integer
        Dim ChkItm As Object
        Dim FilNam As String

        ' Open Each File
        For PrsItm = 0 To ResLst.Items.Count - 1

            ' Process Only Selected
            If ResLst.GetItemChecked(PrsItm) Then

                ' Retrieve File Name
                FilNam = ResLst.Items(PrsItm)

                ' Update Progress Title
                PrcFrm.Text = "Processing [" & FilNam & "]"

                ' Perform Updates
                Try
                    ChkItm = AcdApp.Documents.Open(FilNam)
                    ' Closing with True saves the drawing, so the copy opened by the hidden instance
                    ' is written back to disk.
                    ChkItm.Close(True)
                Catch
                    ' Report Failed Update
                    ' The rest are still processed before the hidden instance quits.
                    SupExtEditor.EchoString(SupExtEditor.ActEdt, "[" & _
                            IO.Path.GetFileName(FilNam) & "] Error Updating Drawing!", True)
                End Try

            End If

            ' Update Progress Indicator
            Dim PrcPct As Short = CInt((PrsItm + 1) / ResLst.Items.Count * 100)

            ' Update Progress Indicator
            ProBar.Value = PrcPct
            ' Progress counts every list entry, checked or not. For example, item 2 of 4 shows
            ' 50%.
            ProLbl.Text = PrcPct.ToString & "%"

        Next

        ' Close AutoCAD
        AcdApp.Quit()
        ' Quit closes the instance started for this run, and the reference is released afterwards.
        AcdApp = Nothing

        ' Reset Cursor
        Cursor = Cursors.Default

        ' Pause Processing for Cancel
        DoEvents()

    End Sub

End Class
