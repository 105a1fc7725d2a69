' Builds a new block from the current Word selection, inserts it into the active CAD space, and
' tags it with extended data that records the source document, block name, file time, style and
' scale. Load fills the style list and check boxes from the registry, and FormClosing writes them
' back. DisplayStatus and Accept each open their own Word connection. UseRel is shared between
' them, and either one can switch it off when no relative path can be built. Accept does its work
' in one transaction and then zooms in a second transaction after the first is committed.
Imports IntelliCAD.EditorInput
Imports Teigha.DatabaseServices
Imports Teigha.Geometry

Partial Public Class PriCreateNew
	Private ActIni As Boolean = False
	Private IsInit As Boolean = True
	''' <summary>
	''' Set only in Load, from RelPth and only for a titled drawing. DisplayStatus or Accept can
	''' clear it, and nothing here sets it back to True afterwards.
	''' </summary>
	Private UseRel As Boolean = False	' Use Relative Path...

	' ============================================================ '
	' Object Event Subroutines

	Private Sub Accept_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Accept.Click
		Dim ErrMsg As String = ""
		Dim DocNam As String = ""
		Dim BlkIns As ObjectId = ObjectId.Null
		Using Tns As Transaction = ActDbs.TransactionManager.StartTransaction()
			' The style's settings are read before insertion because the InsLay key chooses the
			' layer of the new reference.
			StySet = SettingsRead(FindStyleByName(StyLst.Text, "WSS"))
			Dim PntScl As Double = SclFac.Text.ToDouble()
			' The time-keyed name serves as the block name and the Word bookmark name, and it is
			' also stored in the extended data, so all three point to the same content.
			Dim BlkNam As String = "WD2CAD_" & DateTimeKey(Nothing)
			Dim BlkID As ObjectId = BlockAdd(ActDbs, BlkNam)
			Using WrdCom As New WordComDriver(0, True)
				If WrdCom.Connected Then
					Cursor = Cursors.WaitCursor
					DocNam = WrdCom.FileName
					WrdCom.BookmarkName = BlkNam
					' SelectionToBlock fills the definition created above. When it returns False,
					' ErrMsg is set, which skips the insert below.
					If WrdCom.SelectionToBlock(BlkID) Then
						If SavFil.Checked Then
							WrdCom.SaveFile
						End If
					Else
						ErrMsg = "Word Selection Could Not Be Copied!"
					End If
					Cursor = Cursors.Default
				Else
					EchoString(ActEdt, WrdCom.LastError, True)
					ErrMsg = WrdCom.LastError
				End If
			End Using
			' ErrMsg stays empty only when Word was connected and the selection was copied into
			' the block definition, so the block is inserted only then.
			If IsInvalid(ErrMsg) Then
				Dim BlkRec As BlockTableRecord = BlkID.GetObject(OpenMode.ForRead)
				Dim InsPnt As New Point3d(HorPos.Text.ToDouble(), VerPos.Text.ToDouble(), 0.0)
				Dim BlkRef As BlockReference = AddInsert(ActSpc, BlkRec, InsPnt, PntScl, 0, Nothing)
				BlkRef.SetDatabaseDefaults()
				BlkRef.Color = ActDbs.Cecolor
				If HasValidKey(StySet, "InsLay") Then
					BlkRef.LayerId = LayerAdd(ActDbs, StySet("InsLay"), -1)
				End If
				Dim TmpSav As String = DocNam
				Dim XrfSav As String = DocNam
				' TmpSav is the path that gets stored. It becomes relative only when
				' GetRelativePath returns a non-empty string; otherwise the full name is kept and
				' relative mode is turned off.
				If UseRel AndAlso Titled(ActEdt) Then
					Dim TmpRel As String = GetRelativePath(FullName(ActEdt), DocNam)
					If TmpRel.Length > 0 Then
						TmpSav = TmpRel
					Else
						UseRel = False
					End If
				End If
				' A relative stored path is turned back into a full one in XrfSav, so FileDateTime
				' reads the real file. This also covers a relative DocNam.
				If IsRelativeName(TmpSav) Then
					XrfSav = GetRelativeRev(FullName(ActEdt), TmpSav)
				End If
				' Seven entries, indices 0 to 6. Group code 1001 holds the registered application
				' name and each 1000 holds a string, so the order of the entries fixes each
				' value's position in the record.
				Dim XDatTyp(6) As Int16
				Dim XDatVal(6) As String
				XDatTyp(0) = 1001 : XDatVal(0) = "DSTP_WD2CAD"
				XDatTyp(1) = 1000 : XDatVal(1) = "2.0"
				XDatTyp(2) = 1000 : XDatVal(2) = TmpSav
				XDatTyp(3) = 1000 : XDatVal(3) = BlkNam
				XDatTyp(4) = 1000 : XDatVal(4) = CStr(FileDateTime(XrfSav))
				XDatTyp(5) = 1000 : XDatVal(5) = StyLst.Text()
				' Scale 1.5 is stored as "1.500000".
				XDatTyp(6) = 1000 : XDatVal(6) = Format(PntScl, "0.000000")
				XdataSet(BlkRef, XDatTyp, XDatVal)
				BlkIns = BlkRef.ObjectId
				' The link notice appears only after a valid insert and while the NewLnk registry
				' value, which defaults to True, is still True.
				If BlkRef.ObjectId.IsValid AndAlso RegGetValue("WD2CAD", "Create", "NewLnk", True) = True Then
					Dim LnkFrm As New PriLinkAlert()
					LnkFrm.LinkName.Text = "Name: " & BlkNam
					' The IntelliCAD host gets its own modal call, and other hosts use a plain
					' ShowDialog.
					If ProductType(ActEdt) = SupExtEditor.ProductEnum.IntelliCAD Then
						IntelliCAD.ApplicationServices.Application.ShowModalDialog(LnkFrm)
					Else
						LnkFrm.ShowDialog()
					End If
					LnkFrm.Dispose()
				End If
			Else
				MsgBox(ErrMsg, MsgBoxStyle.Exclamation, "WD2CAD Error")
			End If
			Tns.Commit()
		End Using
		' BlkIns stays Null unless the insert ran. The extents are read in a new transaction after
		' the commit, and the zoom window is padded by the 0.05 factor.
		If ZomAre.Checked AndAlso BlkIns.IsValid Then
			Using Tns As Transaction = ActDbs.TransactionManager.StartTransaction()
				Dim BlkRef As BlockReference = BlkIns.GetObject(OpenMode.ForRead)
				ZoomWindow(ActEdt, BlkRef.GeometricExtents.MinPoint, BlkRef.GeometricExtents.MaxPoint, 0.05F)
				Tns.Commit()
			End Using
		End If
		If ClsDia.Checked Then
			Close()
		End If
  End Sub

	Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click
		Close()
  End Sub

	Private Sub ConChk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ConChk.Click
		DisplayStatus()
  End Sub

	Private Sub InsPik_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles InsPik.Click
		' The form is hidden so the user can pick in the drawing, and it is shown again whether or
		' not a point was picked.
		FormHide(ActEdt, Me, False)
		Dim InsOpt = New PromptPointOptions(vbCrLf & "DS> Pick Insertion Point (Upper Left Corner):")
		Dim InsPnt = ActEdt.GetPoint(InsOpt)
		If InsPnt.Status = PromptStatus.OK Then
			HorPos.Text = Format(InsPnt.Value.X, "0.0000")
			VerPos.Text = Format(InsPnt.Value.Y, "0.0000")
		End If
		FormShow(ActEdt, Me, False)
	End Sub

	Private Sub MainForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
		RegPutValue("WD2CAD", "Create", "ClsDia", ClsDia.Checked)
		RegPutValue("WD2CAD", "Create", "RelPth", RelPth.Checked)
		RegPutValue("WD2CAD", "Create", "SavFil", SavFil.Checked)
		RegPutValue("WD2CAD", "Create", "LstSty", StyLst.Text)
		RegPutValue("WD2CAD", "Create", "ZomAre", ZomAre.Checked)
  End Sub

	Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
		If e.KeyCode = Keys.Escape Then
			Close()
		End If
  End Sub

	Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		If DarkTheme(ActEdt) Then SetDark(Me)

		Text = "Word2CAD " & My.Application.Info.Version.Major.ToString & "." & My.Application.Info.Version.Minor.ToString & " Create New"

		For Each TmpKey As String In FindStylesAll("WSS")
			StyLst.Items.Add(System.IO.Path.GetFileNameWithoutExtension(TmpKey))
		Next

		Dim TmpLst As String = RegGetValue("WD2CAD", "Create", "LstSty", "")
		' The saved style is used only if it still exists. Otherwise the first style is chosen,
		' but only when the box is empty.
		If TmpLst <> "" AndAlso StyLst.Items.Contains(TmpLst) Then
			StyLst.Text = TmpLst
		ElseIf StyLst.Text = "" AndAlso StyLst.Items.Count > 0 Then
			StyLst.Text = StyLst.Items(0)
		End If

		ClsDia.Checked = RegGetValue("WD2CAD", "Create", "ClsDia", False)
		ZomAre.Checked = RegGetValue("WD2CAD", "Create", "ZomAre", True)
		RelPth.Checked = RegGetValue("WD2CAD", "Create", "RelPth", False)
		SavFil.Checked = RegGetValue("WD2CAD", "Create", "SavFil", False)

		' An untitled drawing has no path to be relative to, so relative mode is forced off and
		' its check box is disabled.
		If Titled(ActEdt) Then
			UseRel = RelPth.Checked
		Else
			UseRel = False
			RelPth.Enabled = False
		End If

		KeyPreview = True
		IsInit = False
  End Sub

	Private Sub MainForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
		' With TogApp on, every running Word process that has a window title is activated in turn,
		' and then focus goes back to the CAD caption.
		If RegGetValue("WD2CAD", "Defaults", "TogApp", False) = True AndAlso _
			 Process.GetProcessesByName("WINWORD").Length > 0 Then
			For Each WrdPrc As Process In Process.GetProcessesByName("WINWORD")
				If WrdPrc.MainWindowTitle.IsValid Then
					AppActivate(WrdPrc.MainWindowTitle)
				End If
			Next
			AppActivate(Caption(ActEdt))
		End If
		DisplayStatus()
  End Sub

	Private Sub MainForm_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
		If Visible Then
			Dim FndScr As Boolean = False
			For Each ChkScr As Screen In Screen.AllScreens
				' If the form rectangle is not entirely inside one screen's working area, the form
				' is centred on its parent.
				If ChkScr.WorkingArea.Contains(New Drawing.Rectangle(Left, Top, Width, Height)) Then
					FndScr = True
					Exit For
				End If
			Next
			If FndScr = False Then
				CenterToParent()
			End If
		End If
	End Sub

	Private Sub StyLst_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles StyLst.SelectedIndexChanged
		Dim StySet As Dictionary(Of String, String) = SettingsRead(FindStyleByName(StyLst.Text, "WSS"))
		' PntScale takes priority over PntScl. If neither key exists, the scale box keeps its
		' value.
		If StySet.ContainsKey("PntScale") Then
			SclFac.Text = StySet("PntScale")
		ElseIf StySet.ContainsKey("PntScl") Then
			SclFac.Text = StySet("PntScl")
		End If
	End Sub

	Private Sub ShoHlp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShoHlp.Click
		ShowHelp(ActEdt, "placenew.htm")
  End Sub

	' ============================================================ '
	' --- Form Support

	Private Sub DisplayStatus()
		Using WrdCom As New WordComDriver(0, True)
			If WrdCom.Connected Then
				' A True result means a single selected paragraph was widened to the whole
				' document, and the user is told so.
				If WrdCom.CheckSelection() Then
					EchoString(ActEdt, "DS> Only One Paragraph Selected, Expanded To Entire Document!", True)
				End If
				ConRng.Text = "(" & WrdCom.Paragraphs & ") Paragraphs"
				If UseRel AndAlso Titled(ActEdt) Then
					Dim TmpRel As String = GetRelativePath(FullName(ActEdt), WrdCom.FileName)
					If TmpRel.IsValid Then
						ConFil.Text = TmpRel
					Else
						UseRel = False
					End If
				Else
					' Without relative mode or a title, the full name is shown and UseRel is
					' cleared.
					ConFil.Text = WrdCom.FileName()
					UseRel = False
				End If
			Else
				EchoString(ActEdt, WrdCom.LastError, True)
				MsgBox("Microsoft Word does not appear to be running." & vbCrLf & _
							 "Launch Word and open a document file.  Then" & vbCrLf & _
							 "return to CAD and choose the 'Check' button" & vbCrLf & _
							 "in the upper left corner of the dialog.", MsgBoxStyle.Exclamation, "WD2CAD Message")
			End If
		End Using
  End Sub

End Class
