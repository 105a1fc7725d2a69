' Finds drawings whose source files are newer than the date stored in them, and resaves the ones
' the user picks. Drawing paths are collected into SrcLst from a file picker, a folder scan or a
' text list, and the list can be written back out one path per line. The Start button runs
' DoProcess, which reads each drawing into a side database and checks the extended data on
' references to blocks named with the WD2CAD_ prefix against the source file's time. Stale
' drawings go into ResLst already checked, and UpdRes then opens and saves each checked one
' through a hidden application created over COM. PrcAct is the state shared between the Start/Stop
' button and the scan loop, and the DoEvents calls are what let a second click reach it mid-scan.
Imports System.IO
Imports Teigha.Runtime
Imports Teigha.DatabaseServices
Public Class PriDwgUpdate
    Private PrcAct As Boolean
    ''' <summary>
    ''' Only the source list is cleared; results from an earlier search stay in ResLst.
    ''' </summary>
    Private Sub AddClr_Click(sender As Object, e As EventArgs) Handles AddClr.Click
        SrcLst.Items.Clear()
    End Sub
    Private Sub AddFil_Click(sender As Object, e As EventArgs) Handles AddFil.Click
        Using ofd As New OpenFileDialog
            'assign the setting of opendialog 
            ofd.Filter = "CAD Drawing Files (*.dwg)|*.dwg" 'only dwg files
            ofd.Title = "Select Drawing Files" 'the title of the dialogflag
            ofd.Multiselect = True
            If ofd.ShowDialog() = DialogResult.OK Then 'show the dialog
                Dim sArr() As String = ofd.FileNames
                For Each ChkFil As String In sArr
                    ' Duplicates are found by exact string match, so the same file picked twice is
                    ' listed once.
                    If Not SrcLst.Items.Contains(ChkFil) Then
                        SrcLst.Items.Add(ChkFil)
                    End If
                Next
            End If
        End Using
    End Sub
    Private Sub AddFol_Click(sender As Object, e As EventArgs) Handles AddFol.Click
        Using fol As New FolderBrowserDialog
            fol.Description = "Select Folder to Scan"
            fol.ShowNewFolderButton = False
            If fol.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim selFolder As String = fol.SelectedPath
                Dim sArr() As String
                Try
                    If Not IncSub.Checked Then
                        sArr = Directory.GetFiles(selFolder, "*.dwg", SearchOption.TopDirectoryOnly)
                    Else
                        sArr = Directory.GetFiles(selFolder, "*.dwg", SearchOption.AllDirectories)
                    End If
                Catch ex As Exception
                    ' A folder or subfolder that cannot be read is reported, and no files are added.
                    MsgBox("Error Reading Folder!", MsgBoxStyle.Exclamation, Nothing)
                    Exit Sub
                End Try
                ' sArr is always assigned here, because a failed scan leaves through Exit Sub in
                ' the Catch.
                For Each ChkFil As String In sArr
                    If Not SrcLst.Items.Contains(ChkFil) Then
                        SrcLst.Items.Add(ChkFil)
                    End If
                Next
            End If
        End Using
    End Sub
    Private Sub AddLst_Click(sender As Object, e As EventArgs) Handles AddLst.Click
        Using ofd As New OpenFileDialog
            ofd.Title = "Select Data Source"
            ofd.Filter = "File Name List (*.txt)|*.txt|All files (*.*)|*.*"
            ofd.RestoreDirectory = True
            If ofd.ShowDialog = Windows.Forms.DialogResult.OK Then
                Try
                    Using MyReader As New System.IO.StreamReader(ofd.FileName)
                        Dim line As String
                        Do
                            line = MyReader.ReadLine()
                            ' At end of file ReadLine gives Nothing, which VB compares equal to
                            ' "", so this test skips both blank lines and the final read before
                            ' the loop ends.
                            If line <> "" Then
                                ' A name without a folder separator is taken as relative to the list file's
                                ' folder. For example, a.dwg in C:\Lists\x.txt becomes C:\Lists\a.dwg.
                                If InStr(line, Path.DirectorySeparatorChar) = 0 Then line = Path.GetDirectoryName(ofd.FileName) & "\" & line
                                If Not SrcLst.Items.Contains(line) Then SrcLst.Items.Add(line)
                            End If
                        Loop Until line Is Nothing
                        MyReader.Close()
                    End Using
                Catch ex As Exception
                    MsgBox("Error Reading File!", MsgBoxStyle.Exclamation, Nothing)
                End Try
            End If
        End Using
    End Sub
    Private Sub AddSav_Click(sender As Object, e As EventArgs) Handles AddSav.Click
        Using sfd As New SaveFileDialog
            sfd.Title = "Create Data File"
            sfd.Filter = "File Name List (*.txt)|*.txt|All files (*.*)|*.*"
            sfd.RestoreDirectory = True
            If sfd.ShowDialog = Windows.Forms.DialogResult.OK Then
                Try
                    Using MyWriter As New System.IO.StreamWriter(sfd.FileName)
                        ' One path per line is the same format AddLst reads back.
                        Dim i As Int16
                        For i = 0 To SrcLst.Items.Count - 1
                            MyWriter.WriteLine(SrcLst.Items.Item(i))
                        Next
                        MyWriter.Close()
                    End Using
                Catch ex As Exception
                    MsgBox("Error Creating File!", MsgBoxStyle.Exclamation, Nothing)
                End Try
            End If
        End Using
    End Sub
    ''' <summary>
    ''' Scans every listed drawing for stale markers and appends the stale ones to ResLst. With an
    ''' empty source list nothing happens, and the cursor and progress bar are left as they were.
    ''' </summary>
    Private Sub DoProcess()
        If SrcLst.Items.Count > 0 Then
            Cursor = Cursors.WaitCursor
            ProBar.Value = 0
            ProLbl.Text = "0%"
            DoEvents()

            Dim cnt As Int16 = 0
            ' SrcLst is sorted, so drawings are checked in alphabetical path order, not the order
            ' they were added. A copy is walked, as Clear and the Add buttons still run during the
            ' DoEvents calls below.
            Dim DrgArr() As String = SrcLst.Items.Cast(Of String).ToArray()
            For Each FndDrw As String In DrgArr
                Dim ItmAdd As Boolean = False
                ' A Stop click handled during DoEvents clears PrcAct, so the scan stops before the
                ' next drawing rather than in the middle of one.
                If Not PrcAct Then Exit For
                'update the label
                PrcFrm.Text = "Processing [" + Path.GetFileName(FndDrw) + "]"
                'check if acad/dwg and fileversion is not higher
                Try
                    ' A drawing whose version number is higher than the highest the library reads
                    ' is not opened, only reported.
                    If DwgVersInt(FndDrw) <= DwgVersMax() Then
                        'read the dwg file to a database
                        Using tmpDb As New Database(False, True)
                            ' The transaction is only read through and is never committed, so the
                            ' drawing on disk is not changed.
                            Using tmpTrs As Transaction = tmpDb.TransactionManager.StartTransaction
                                tmpDb.ReadDwgFile(FndDrw, IO.FileShare.ReadWrite, False, Nothing)
                                Using tmpBlkTbl As BlockTable = tmpDb.BlockTableId.GetObject(OpenMode.ForRead)
                                    For Each btrID As ObjectId In tmpBlkTbl
                                        ' After a stale marker is found, the GoTo lands at the end
                                        ' of this loop's body, and this test then ends the loop.
                                        If ItmAdd Then Exit For
                                        Dim tmpBtrRcd As BlockTableRecord = tmpTrs.GetObject(btrID, OpenMode.ForRead)
                                        ' Only layout records (model space and the paper layouts)
                                        ' are searched, so references placed inside other block
                                        ' definitions are not checked.
                                        If tmpBtrRcd.IsLayout Then
                                            For Each EntID As ObjectId In tmpBtrRcd
                                                Dim tmpObj As Entity = tmpTrs.GetObject(EntID, OpenMode.ForRead)
                                                'check if object is blockreference
                                                If TypeOf tmpObj Is BlockReference Then
                                                    Dim tmpBtrf As BlockReference = tmpObj
                                                    Dim tmpBtrfRcd As BlockTableRecord = CType(tmpTrs.GetObject(tmpBtrf.BlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                                                    ' Only references whose block name starts with
                                                    ' WD2CAD_ are treated as markers.
                                                    If tmpBtrfRcd.Name.StartsWith("WD2CAD_") Then
                                                        Using rb As ResultBuffer = tmpObj.XData
                                                            If Not rb Is Nothing Then
                                                                'get the data from the marker
                                                                Dim rbItems As New List(Of String)
                                                                Dim rbEnumerator As IEnumerator = rb.GetEnumerator()
                                                                While (rbEnumerator.MoveNext())
                                                                    Dim rbValue As TypedValue = CType(rbEnumerator.Current, TypedValue)
                                                                    ' Every value is turned into a string whatever its
                                                                    ' type code, so the dates below are parsed from
                                                                    ' text.
                                                                    rbItems.Add(rbValue.Value.ToString)
                                                                End While
                                                                Dim SrcFil As String = ""
                                                                Dim SavDat As Date
                                                                ' Item 0 must be the marker tag and item 1 its
                                                                ' format. Format 1.0 keeps the date at index 3 and
                                                                ' 2.0 at index 4. Any other tag or format leaves
                                                                ' SrcFil empty, so the File.Exists test below
                                                                ' skips the marker.
                                                                If rbItems(0) = "DSTP_WD2CAD" Then
                                                                    Select Case rbItems(1)
                                                                        Case "1.0"
                                                                            SrcFil = rbItems(2)
                                                                            SavDat = rbItems(3)
                                                                        Case "2.0"
                                                                            SrcFil = rbItems(2)
                                                                            SavDat = rbItems(4)
                                                                    End Select
                                                                End If
                                                                ' A relative path is seen from the drawing that holds it.
                                                                If IsRelativeName(SrcFil) Then SrcFil = GetRelativeRev(FndDrw, SrcFil)
                                                                ' A source file that no longer exists, or an unknown
                                                                ' tag or format, leaves the drawing unflagged.
                                                                If IO.File.Exists(SrcFil) Then
                                                                    Dim actFileDate As Date = FileDateTime(SrcFil)
                                                                    'check if datasource is newer
                                                                    If DateDiff("n", SavDat, actFileDate) > 0 Then
                                                                        ItmAdd = True
                                                                        ' The jump leaves the entity loop and the Using
                                                                        ' block, which disposes rb, so one stale marker is
                                                                        ' enough and the rest of the drawing is skipped.
                                                                        GoTo EndProcInvMrk
                                                                    End If
                                                                End If
                                                            End If
                                                        End Using
                                                    End If
                                                End If
                                            Next
                                        End If
' The label sits at the end of the block record loop's body, so control goes straight to the exit
' test at the top of the next pass.
EndProcInvMrk:
                                    Next
                                End Using
                            End Using
                        End Using
                    Else
                        ' The message goes to the editor named by ActEdt, with only the file name
                        ' rather than the full path.
                        EchoString(ActEdt, "[" & Path.GetFileName(FndDrw) & "] Incompatible Drawing!", True)
                    End If
                Catch ex As Exception
                    ' A drawing that cannot be read (missing, locked or corrupt) is reported, not
                    ' listed, and still counts toward progress.
                    EchoString(ActEdt, "[" & Path.GetFileName(FndDrw) & "] Error Reading Drawing!", True)
                End Try

                'check if invalid marker switch is true
                If ItmAdd Then
                    ' Stale drawings are added already checked, so UpdRes processes all of them
                    ' unless the user unchecks some.
                    ResLst.Items.Add(FndDrw)
                    ResLst.SetItemChecked(ResLst.Items.Count - 1, True)
                End If
                cnt += 1
                'Calculate progress and update progress bar and checks
                Dim prog As Short = CShort((cnt / DrgArr.Length) * 100)
                ProBar.Value = prog
                ProLbl.Text = prog.ToString & "%"
                DoEvents()
            Next

            ' The bar is set to 100% even when the scan was stopped early.
            ProBar.Value = 100
            ProLbl.Text = "100%"
            Cursor = Cursors.Default
            DoEvents()
        End If
    End Sub
    Private Sub ShoHlp_Click(sender As Object, e As EventArgs) Handles ShoHlp.Click
        ShowHelp(ActEdt, "cdwgupdate.htm")
    End Sub
    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The dark theme is applied only when the editor reports one.
        If DarkTheme(ActEdt) Then
            SetDark(Me)
        End If
        Text = My.Application.Info.AssemblyName & " Drawing Update"
    End Sub
    ''' <summary>
    ''' Each time the form is shown, it is recentred on its owner if its rectangle is not wholly
    ''' inside some screen's working area, for example after a monitor is removed.
    ''' </summary>
    Private Sub MainForm_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Visible Then
            'check if center in screen
            Dim InScr As Boolean = False
            For Each scr As Screen In Screen.AllScreens
                If scr.WorkingArea.Contains(New Rectangle(Left, Top, Width, Height)) Then
                    InScr = True
                    Exit For
                End If
            Next
            'if not in screen center form to owner
            If Not InScr Then
                CenterToParent()
            End If
        End If
    End Sub
    ''' <summary>
    ''' The handler runs again while the scan is in progress, through the DoEvents calls. That
    ''' second click takes the Else branch and clears PrcAct, and the first call resets the button
    ''' and label once DoProcess returns.
    ''' </summary>
    Private Sub StaStp_Click(sender As Object, e As EventArgs) Handles StaStp.Click
        If Not PrcAct Then
            'intialise search
            ResLst.Items.Clear()
            StaStp.Text = "Stop Search"
            PrcAct = True
            'start the process
            DoProcess()
            'restore datasource adding
            StaStp.Text = "Start Search"
            PrcFrm.Text = "Processing"
            PrcAct = False
        Else
            StaStp.Text = "Start Search"
            PrcFrm.Text = "Processing"
            PrcAct = False
        End If
    End Sub
    Private Sub CpyClp_Click(sender As Object, e As EventArgs) Handles CpyClp.Click
        If ResLst.Items.Count > 0 Then
            Dim copyString As String = ""
            'add results to string
            For Each LstTxt As String In ResLst.Items
                ' Lines are joined with CR LF and no trailing line break, so one result copies as
                ' just its path.
                copyString = copyString & IIf(copyString.Length > 0, vbCrLf, "")
                copyString = copyString & LstTxt
            Next
            'copy strng to clipboard
            Clipboard.SetText(copyString)
        End If
    End Sub
    ''' <summary>
    ''' Opens and saves each checked drawing through one hidden application instance, then quits it.
    ''' With nothing checked, no application is started.
    ''' </summary>
    Private Sub UpdRes_Click(sender As Object, e As EventArgs) Handles UpdRes.Click
        If ResLst.CheckedItems.Count > 0 Then
            Cursor = Cursors.WaitCursor
            ProBar.Value = 0
            ProLbl.Text = "0%"
            DoEvents()

            Dim acAp As Object
            ' An empty server name creates the instance on the local machine; the program ID comes
            ' from ComAppString for the active editor.
            acAp = CreateObject(ComAppString(ActEdt), "")
            acAp.Visible = False
            For i As Integer = 0 To ResLst.Items.Count - 1
                Dim PrcPct As Int16
                If ResLst.GetItemChecked(i) Then
                    Dim FilNam As String = ResLst.Items.Item(i)

                    'update the label
                    PrcFrm.Text = "Processing [" + FilNam + "]"

                    'opening the file
                    Try
                        ' Close(True) saves the drawing as the application closes it, and the
                        ' returned document is not kept.
                        acAp.Documents.Open(FilNam).Close(True)
                    Catch ex As Exception
                        ' A drawing that cannot be opened or saved is reported, and the rest are still
                        ' processed before the hidden application quits.
                        EchoString(ActEdt, "[" & Path.GetFileName(FilNam) & "] Error Updating Drawing!", True)
                    End Try
                End If
                'Calculate progress and update progress bar and checks
                PrcPct = CShort((i + 1) / ResLst.Items.Count * 100)
                ProBar.Value = PrcPct
                ProLbl.Text = PrcPct.ToString & "%"
            Next
            ' Quit ends the hidden instance. Clearing the reference afterwards drops the form's
            ' hold on the COM object.
            acAp.Quit()
            acAp = Nothing
            Cursor = Cursors.Default
            DoEvents()
        End If
    End Sub
End Class
