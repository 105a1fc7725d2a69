' Copies the current Word selection into a new block definition, inserts it at a chosen point and
' scale, and tags the insert with extended data that points back to the Word file. Load fills the
' style list and restores options from the registry, and FormClosing writes them back.
' Accept_Click runs the copy, insert and tagging in one transaction, then zooms in a second one
' after the commit. DisplayStatus runs when the form is shown and from the check button, and it
' shares the UseRel flag with Accept_Click; either one may clear it.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Public Class PriCreateNew
#Region "   Handles"
    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click
        'Purpose:   Start Process
        'Created:   06/25/09
        'Revised:   01/20/14 - Added Style %Scale
        '           01/21/14 - Added Relative Path
        '           02/11/15 - Added Process Alert
        '           12/24/15 - Updated Xdata
        '           01/26/17 - Add Legacy Registration

        Const DirMde As Integer = 0
        ' Stays Null unless the insert is created, so the zoom step after the commit does nothing
        ' when the copy or the connection failed.
        Dim ConBlk As ObjectId = ObjectId.Null
        Dim TmpPth As String
        Dim ErrMsg As String = ""
        Dim ZomTns As Transaction
        Dim BlkRef As BlockReference

        Using Tns As Transaction = ActDbs.TransactionManager.StartTransaction
            StySet = SettingsRead(FindStyleByName(StyLst.Text, "WSS"))
            TmpPth = ""
            Dim InsBlk As ObjectId
            Dim InsScl As Double = ToDouble(SclFac.Text)
            ' One key names the block, the Word bookmark and xdata slot 3, so the Word text and
            ' the drawing insert carry the same identifier.
            Dim BlkNam As String = "WD2CAD_" + DateTimeKey(Nothing)
            ' The block definition is created before Word is contacted, so SelectionToBlock has a
            ' target to fill.
            InsBlk = BlockAdd(ActDbs, BlkNam)
            ' The driver is disposed at End Using, before the insert, so anything needed from Word
            ' later must be copied out first, as TmpPth is.
            Using Wrd As New WordComDriver(DirMde, True)
                If Wrd.Connected Then
                    Cursor = Cursors.WaitCursor
                    TmpPth = Wrd.FileName
                    '-- Assign Bookmark Name
                    Wrd.BookmarkName = BlkNam
                    If Wrd.SelectionToBlock(InsBlk) Then
                        ' The Word file is saved only when the copy succeeded and the option is
                        ' checked.
                        If SavFil.Checked Then
                            Wrd.SaveFile()
                        End If
                    Else
                        ErrMsg = "Word Selection Could Not Be Copied!"
                    End If
                    Cursor = Cursors.Default
                Else
                    '-- Error Handler
                    EchoString(ActEdt, Wrd.LastError, True)
                    ' ErrMsg is set here or when the copy fails. It is what sends the code to the
                    ' message box instead of the insert.
                    ErrMsg = Wrd.LastError
                End If
            End Using
            '-- Valid Selection
            If IsInvalid(ErrMsg) Then
                '-- Block Table Record
                Dim BlkRec As BlockTableRecord = InsBlk.GetObject(OpenMode.ForRead)
                '-- Insertion Point
                Dim InsPnt As New Point3d(ToDouble(HorPos.Text), ToDouble(VerPos.Text), 0.0#)
                '-- Insertion Object
                BlkRef = AddInsert(ActSpc, BlkRec, InsPnt, InsScl, 0, Nothing)
                ' The insert takes the current color, and it takes a layer only when the chosen
                ' style defines InsLay.
                With BlkRef
                    .SetDatabaseDefaults()
                    .Color = ActDbs.Cecolor
                    If HasValidKey(StySet, "InsLay") Then
                        .LayerId = LayerAdd(ActDbs, StySet("InsLay"), -1)
                    End If
                    ' StrPth is the path written to xdata and may become relative, while FilTme
                    ' must resolve to a real file so FileDateTime can read its time stamp.
                    Dim StrPth As String = TmpPth
                    Dim FilTme As String = TmpPth
                    Dim TmpRel As String
                    ' A relative path needs a saved drawing as its base. An empty result turns
                    ' UseRel off for the rest of the dialog session, so later Accepts and
                    ' DisplayStatus use the absolute path.
                    If UseRel AndAlso Titled(ActEdt) Then
                        TmpRel = GetRelativePath(FullName(ActEdt), TmpPth)
                        If TmpRel.Length > 0 Then
                            StrPth = TmpRel
                        Else
                            UseRel = False
                        End If
                    End If
                    ' A relative path is resolved back against the drawing's full name before the
                    ' file time is read.
                    If IsRelativeName(StrPth) Then
                        FilTme = GetRelativeRev(FullName(ActEdt), StrPth)
                    End If
                    ' Seven slots, 0 to 6: group code 1001 holds the application name and each
                    ' 1000 is a string. The slot order is the record layout: version, Word path,
                    ' block name, file time, style name and scale.
                    Dim XdatTypVal(6) As Short
                    Dim XdatStrVal(6) As String
                    XdatTypVal(0) = 1001
                    XdatStrVal(0) = "DSTP_WD2CAD"
                    XdatTypVal(1) = 1000
                    XdatStrVal(1) = "2.0"
                    XdatTypVal(2) = 1000
                    XdatStrVal(2) = StrPth
                    XdatTypVal(3) = 1000
                    XdatStrVal(3) = BlkNam
                    XdatTypVal(4) = 1000
                    XdatStrVal(4) = CStr(FileDateTime(FilTme))
                    XdatTypVal(5) = 1000
                    XdatStrVal(5) = StyLst.Text
                    XdatTypVal(6) = 1000
                    ' The scale is written with six decimals, so 1.5 is stored as "1.500000".
                    XdatStrVal(6) = Format(InsScl, "0.000000")
                    XdataSet(BlkRef, XdatTypVal, XdatStrVal)
                End With
                ' The ObjectId is kept so that the zoom can reopen the insert after this
                ' transaction has committed and been disposed.
                ConBlk = BlkRef.ObjectId
                If BlkRef.ObjectId.IsValid Then
                    ' The link alert appears only when the NewLnk registry value is true, which is
                    ' also its default.
                    If RegGetValue("WD2CAD", "Create", "NewLnk", True) = True Then
                        Dim LnkNot As New PriLinkAlert()
                        LnkNot.LinkName.Text = "Name: " + BlkNam
                        ' Under IntelliCAD the dialog is shown through the host's modal dialog
                        ' call; other hosts use the plain WinForms ShowDialog.
                        If ProductType(ActEdt) = ProductEnum.IntelliCAD Then
                            Autodesk.AutoCAD.ApplicationServices.
                                Application.ShowModalDialog(LnkNot)
                        Else
                            LnkNot.ShowDialog()
                        End If
                        LnkNot.Dispose()
                    End If
                End If
            Else
                ' The transaction is still committed after this message, so the block definition
                ' created above remains in the drawing.
                MsgBox(ErrMsg, MsgBoxStyle.Exclamation, "WD2CAD Error")
            End If
            Tns.Commit()
        End Using
        '-- Zoom Window
        If ZomAre.Checked Then
            ' The zoom opens the insert in its own transaction because the first transaction has
            ' ended. The Finally disposes it even if reading the extents throws.
            If ConBlk.IsValid Then
                ZomTns = ActDbs.TransactionManager.StartTransaction
                Try
                    BlkRef = ConBlk.GetObject(OpenMode.ForRead)
                    ZoomWindow(ActEdt,
                               BlkRef.GeometricExtents.MinPoint,
                               BlkRef.GeometricExtents.MaxPoint, 0.05)
                    ZomTns.Commit()
                Finally
                    If Not ZomTns Is Nothing Then ZomTns.Dispose()
                End Try
            End If
        End If
        ' The dialog closes only after the zoom, so the zoom runs whether or not the dialog stays
        ' open.
        If ClsDia.Checked Then Close()
    End Sub
    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        'Purpose:   Process Cancel Command
        'Created:   06/25/09
        Close()
    End Sub
    Private Sub ConChk_Click(sender As Object, e As EventArgs) Handles ConChk.Click
        'Purpose:   Switch Button 12/02/12
        'Created:   12/02/12
        DisplayStatus()

    End Sub
    Private Sub InsPik_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InsPik.Click
        'Purpose:   Picks Insertion Point
        'Created:   06/28/09
        FormHide(ActEdt, Me, False)
        ' The form is hidden while the point is picked and shown again after the prompt whether
        ' the pick succeeded or not. On a cancel the old coordinates stay, and Z is always
        ' dropped.
        Dim InsOpt As New PromptPointOptions(
            vbCrLf + "DS> Pick Insertion Point (Upper Left Corner):")
        Dim InsPnt As PromptPointResult
        InsPnt = ActEdt.GetPoint(InsOpt)
        If InsPnt.Status = PromptStatus.OK Then
            HorPos.Text = Format(InsPnt.Value.X, "0.0000")
            VerPos.Text = Format(InsPnt.Value.Y, "0.0000")
        End If
        FormShow(ActEdt, Me, False)
    End Sub
    ''' <summary>
    ''' Option states and the last style are saved on every close, including Cancel and Escape, and
    ''' MainForm_Load reads them back.
    ''' </summary>
    Private Sub MainForm_FormClosing(ByVal sender As Object,
                                     ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        'Purpose:   Form Closing Event
        'Created:   06/25/09
        RegPutValue("WD2CAD", "Create", "ClsDia", ClsDia.Checked)
        RegPutValue("WD2CAD", "Create", "RelPth", RelPth.Checked)
        RegPutValue("WD2CAD", "Create", "SavFil", SavFil.Checked)
        RegPutValue("WD2CAD", "Create", "LstSty", StyLst.Text)
        RegPutValue("WD2CAD", "Create", "ZomAre", ZomAre.Checked)
    End Sub
    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        'Purpose:   Handles Key Down Event
        'Created:   06/25/09
        If e.KeyCode = Keys.Escape Then
            Close()
        End If
    End Sub
    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Purpose:   Load Form Event
        'Created:   06/25/09
        'Revised:   01/22/14 - Added Relative Path
        '           01/03/14 - Added Current File Style Support

        Dim CurSet As String

        If DarkTheme(ActEdt) Then
            SetDark(Me)
        End If
        Text = "Word2CAD " + My.Application.Info.Version.Major.ToString +
                "." + My.Application.Info.Version.Minor.ToString + " Create New"
        For Each Itm As String In FindStylesAll("WSS")
            StyLst.Items.Add(System.IO.Path.GetFileNameWithoutExtension(Itm))
        Next Itm
        '-- Default Selection
        CurSet = RegGetValue("WD2CAD", "Create", "LstSty", "")
        ' The saved style is restored only if it still exists among the found styles. Otherwise
        ' the first style is used when nothing is selected yet.
        If CurSet <> "" AndAlso StyLst.Items.Contains(CurSet) Then
            StyLst.Text = CurSet
        ElseIf StyLst.Text = "" AndAlso
            StyLst.Items.Count > 0 Then
            StyLst.Text = StyLst.Items(0)
        End If
        ClsDia.Checked = RegGetValue("WD2CAD", "Create", "ClsDia", False)
        ZomAre.Checked = RegGetValue("WD2CAD", "Create", "ZomAre", True)
        RelPth.Checked = RegGetValue("WD2CAD", "Create", "RelPth", False)
        SavFil.Checked = RegGetValue("WD2CAD", "Create", "SavFil", False)
        ' Relative paths need a saved drawing, so for an unsaved one the option is forced off and
        ' its checkbox is disabled.
        If Titled(ActEdt) Then
            UseRel = RelPth.Checked
        Else
            UseRel = False
            RelPth.Enabled = False
        End If
        ' KeyPreview lets the form's KeyDown see Escape before the focused control does.
        KeyPreview = True
        IsInit = False
    End Sub
    Private Sub MainForm_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        'Purpose:   Form Showm Event
        'Created:   06/25/09
        If RegGetValue("WD2CAD", "Defaults", "TogApp", False) = True Then
            ' When TogApp is set, each Word process that has a window title is activated, and then
            ' the CAD window is activated again.
            If Process.GetProcessesByName("WINWORD").Length > 0 Then
                For Each WrdPrc As Process In System.Diagnostics.Process.GetProcessesByName("WINWORD")
                    If IsValid(WrdPrc.MainWindowTitle) Then AppActivate(WrdPrc.MainWindowTitle)
                Next
                AppActivate(Caption(ActEdt))
            End If
        End If
        DisplayStatus()
    End Sub
    Private Sub MainForm_VisibleChanged(sender As Object, e As EventArgs) Handles MyBase.VisibleChanged
        'Purpose:   Validate Form Location
        'Created:   08/01/13
        If Visible Then
            '-- Active Screen
            Dim Present As Boolean = False
            ' The form counts as visible only if its whole rectangle fits inside one screen's
            ' working area; a form that only partly overlaps a screen is re-centered on its
            ' parent.
            For Each ActScr As Screen In Screen.AllScreens
                If ActScr.WorkingArea.Contains(
                    New Rectangle(Left, Top, Width, Height)) Then
                    '-- Form On Screen
                    Present = True
                    Exit For
                End If
            Next
            '-- Set Location
            If Not Present Then
                CenterToParent()
            End If
        End If
    End Sub
    Private Sub StyLst_SelectedIndexChanged(sender As Object, e As EventArgs) Handles StyLst.SelectedIndexChanged
        'Purpose:   Sets Insertion Scale Based On Style Selection
        'Created:   01/20/14

        Dim CurStg As String
        Dim CurAry As Dictionary(Of String, String)

        CurStg = FindStyleByName(StyLst.Text, "WSS")
        CurAry = SettingsRead(CurStg)
        ' PntScale is preferred over PntScl. If the style has neither key, the current scale text
        ' is left unchanged.
        If CurAry.ContainsKey("PntScale") Then
            SclFac.Text = CurAry("PntScale")
        ElseIf CurAry.ContainsKey("PntScl") Then
            SclFac.Text = CurAry("PntScl")
        End If
    End Sub
    Private Sub ShoHlp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
        'Purpose:   Shows Help Topic
        'Created:   06/25/09
        ShowHelp(ActEdt, "placenew.htm")
    End Sub

#End Region

    Private ActIni As Boolean = False
    Private IsInit As Boolean = True
    ''' <summary>
    ''' Relative-path mode for this session. It is set from RelPth only in MainForm_Load and cleared
    ''' by DisplayStatus or Accept_Click when no relative path can be formed.
    ''' </summary>
    Private UseRel As Boolean = False

    ''' <summary>
    ''' Connects to Word again each time it runs, so the paragraph count and file shown reflect
    ''' Word's state at that moment.
    ''' </summary>
    Private Sub DisplayStatus()
        'Purpose:   Display Active Document Information
        'Created:   12/02/12
        'Revised:   01/20/14 - Added Relative Path

        Using Wrd As New WordComDriver(0, True)
            If Wrd.Connected Then
                ' When CheckSelection is true the driver reports one selected paragraph, and the
                ' message says the range was expanded to the whole document.
                If Wrd.CheckSelection Then
                    EchoString(ActEdt,
                               "DS> Only One Paragraph Selected, Expanded To Entire Document!", True)
                End If
                ConRng.Text = "(" + CStr(Wrd.Paragraphs) + ") Paragraphs"
                ' Every branch that shows the absolute name also clears UseRel, so Accept_Click
                ' stores an absolute path whenever this display shows one.
                If UseRel AndAlso Titled(ActEdt) Then
                    Dim RelStg As String = GetRelativePath(FullName(ActEdt), Wrd.FileName)
                    If IsValid(RelStg) Then
                        ConFil.Text = RelStg
                    Else
                        UseRel = False
                    End If
                Else
                    ConFil.Text = Wrd.FileName
                    UseRel = False
                End If
            Else
                EchoString(ActEdt, Wrd.LastError, True)
                ' The message asks the user to start Word and press the check button, which runs
                ' this method again through ConChk_Click.
                MsgBox("Microsoft Word does not appear to be running." + vbCrLf +
                       "Launch Word and open a document file.  Then" + vbCrLf +
                       "return to CAD and choose the 'Check' button" + vbCrLf +
                       "in the upper left corner of the dialog.", MsgBoxStyle.Exclamation, "WD2CAD Message")
            End If
        End Using
    End Sub
End Class
