' A WinForms dialog, run inside AutoCAD, edits named style settings kept as .WSS files. On load it
' fills the style list from AppSupport.FindStylesAll and the override font list from
' SupExtDatabase.StyleList. Selecting a style reads its file into a dictionary that SetControls
' spreads over the controls. Saving reverses that path: GetControls gathers the controls and
' AppSupport.SettingsWrite writes them. The pick buttons hide the form, prompt for a positive
' distance on the command line and then show the form again.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports System.IO

Public Class PriStyleMan
   ''' <summary>
   ''' Raised only while StySaveExt_Click changes StyLst.Text, so the selection handler does not
   ''' reread the file just written and overwrite the controls.
   ''' </summary>
   Dim IsInitializing As Boolean = False
   Private Sub ImgPik_Click(ByVal sender As System.Object, _
           ByVal e As System.EventArgs) Handles ImgPik.Click
      ' The form is hidden so the user can pick points in the drawing; FormShow at the end runs
      ' whether or not the prompt succeeds.
      SupExtEditor.FormHide(SupExtEditor.ActEdt(), Me, False)
      Dim PromptOptions As New PromptDistanceOptions _
      (vbCrLf & "DS> Image Indent:")
      ' With zero and negatives refused, ImgInd only receives positive values at four decimals,
      ' for example 2.5 becomes "2.5000"; a cancelled prompt leaves it unchanged.
      PromptOptions.AllowZero = False
      PromptOptions.AllowNegative = False
      Dim PromptResult As PromptDoubleResult = _
      SupExtEditor.ActEdt().GetDistance(PromptOptions)
      If PromptResult.Status() = PromptStatus.OK Then
         ImgInd.Text = PromptResult.Value.ToString("0.0000")
      End If
      SupExtEditor.FormShow(SupExtEditor.ActEdt(), Me, False)
   End Sub
   Private Sub InsSel_Click(ByVal sender As System.Object, _
           ByVal e As System.EventArgs) Handles LaySel.Click
      ' Layer names are read inside a transaction that is committed once the user has chosen.
      Using Trx As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction
         Dim LayLst As New List(Of String)
         LayLst.AddRange(SupExtDatabase.LayerList(SupExtDatabase.ActDbs(), False).ToArray)
         ' With no layers no dialog opens, and an empty choice leaves InsLay as it was.
         If 0 < LayLst.Count Then
            Dim SelLay As String =
            GenSelectMod.SelectItem("Select Layer", LayLst, False)
            If 0 < SelLay.Length Then InsLay.Text = SelLay
         End If
         Trx.Commit()
      End Using
   End Sub
   Private Sub MainForm_KeyDown(ByVal sender As Object, _
           ByVal e As System.Windows.Forms.KeyEventArgs) _
   Handles Me.KeyDown
      ' Escape reaches the form even when a child control has focus, because Load sets KeyPreview.
      If e.KeyCode = Keys.Escape Then Close()
   End Sub
   Private Sub MainForm_Load(ByVal sender As System.Object, _
      ByVal e As System.EventArgs) Handles MyBase.Load
      If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) = True Then
         SupExtControls.SetDark(Me)
      End If
      Dim LstSty As List(Of String) = AppSupport.FindStylesAll("WSS")
      For Each CurSty As String In LstSty
         ' Only the bare name is listed; other handlers rebuild the path from it.
         StyLst.Items.Add(IO.Path.GetFileNameWithoutExtension(CurSty))
      Next
      ' This fires SelectedIndexChanged, which loads the first style's settings, so at least one
      ' style file must be found.
      StyLst.SelectedIndex = 0
      Dim LstOvr As New List(Of String)
      Using Trx As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction
         LstOvr.AddRange(SupExtDatabase.StyleList(SupExtDatabase.ActDbs(), False).ToArray)
         LstOvr.Sort()
         ' Appended after sorting, the empty entry stays last and lets the user choose no override
         ' font.
         LstOvr.Add("")
         OvrFnt.Items.AddRange(LstOvr.ToArray)
         Trx.Commit()
      End Using
      Me.KeyPreview = True
   End Sub
   Private Sub MainForm_VisibleChanged(ByVal sender As Object, _
                                       ByVal e As EventArgs) _
    Handles Me.VisibleChanged
      If Visible = True Then
         Dim IsIn As Boolean = False
         For Each CurScr As Screen In Screen.AllScreens
            ' The whole form rectangle must lie inside one screen's working area; a form that
            ' straddles two screens or sits off-screen is recentred on its parent.
            If CurScr.WorkingArea.Contains(New Rectangle(Left, Top, Width, Height)) = True Then
               IsIn = True
               Exit For
            End If
         Next
         If IsIn = False Then CenterToParent()
      End If
   End Sub
   Private Sub OvrSiz_Validating(sender As Object, _
                                 e As System.ComponentModel.CancelEventArgs) _
   Handles OvrSiz.Validating
      If OvrSiz.Text.Length > 0 Then
         ' A fraction is replaced by its decimal: "3/8" gives Val("3")/Val("8") = 0.375, shown as
         ' "0.375000". Only the first two parts are used, and text without a slash is kept as
         ' typed.
         If OvrSiz.Text.Contains("/") Then
            Dim Segs() As String = Split(OvrSiz.Text, "/")
            Dim NewVal As Double = Val(Segs(0)) / Val(Segs(1))
            OvrSiz.Text = Format$(NewVal, "0.000000")
         End If
      End If
   End Sub
   Private Sub PagPik_Click(ByVal sender As System.Object, _
          ByVal e As System.EventArgs) Handles PagPik.Click
      SupExtEditor.FormHide(SupExtEditor.ActEdt(), Me, False)
      ' Same hide, prompt and show pattern as ImgPik, here filling PagWid.
      Dim PromptOptions As New PromptDistanceOptions _
      (vbCrLf & "DS> Page Width:")
      PromptOptions.AllowZero = False
      PromptOptions.AllowNegative = False
      Dim PromptResult As PromptDoubleResult = _
      SupExtEditor.ActEdt().GetDistance(PromptOptions)
      If PromptResult.Status() = PromptStatus.OK Then
         PagWid.Text = PromptResult.Value.ToString("0.0000")
      End If
      SupExtEditor.FormShow(SupExtEditor.ActEdt(), Me, False)
   End Sub
   Private Sub ShoHlp_Click(ByVal sender As System.Object, _
           ByVal e As System.EventArgs) Handles ShoHlp.Click
      SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), "styleman.htm")
   End Sub
   Private Sub StyKillExt_Click(ByVal sender As System.Object, _
           ByVal e As System.EventArgs) Handles StyKillExt.Click
      ' Lower-casing protects "!defaults" in any capitalisation.
      If LCase(StyLst.Text) <> "!defaults" Then
         Dim StyPth As String = _
         My.Application.Info.DirectoryPath & "\Data\" & StyLst.Text & ".WSS"
         ' If the file is not in the Data folder, nothing is removed and no message is shown.
         If File.Exists(StyPth) = True Then
            File.Delete(StyPth)
            StyLst.Items.Remove(StyLst.SelectedItem)
            ' Removing the entry does not reload anything, so the controls are cleared explicitly.
            ClearControls()
         End If
      Else
         MsgBox("Cannot Delete Default Style", MsgBoxStyle.Exclamation, Text)
      End If
   End Sub
   Private Sub StySaveExt_Click(ByVal sender As System.Object, _
           ByVal e As System.EventArgs) Handles StySaveExt.Click
      ' The current style name is offered as the default.
      Dim StyNam As String = _
      GenInputMod.InputWindow("Enter the name to use for the external style file." & _
      "  Do not include an extension, the application will append its own.", _
      "Save Style", StyLst.Text, SupGenForms.Center(SupExtEditor.WindowsRect(SupExtEditor.ActEdt())))
      StyNam = StyNam.Trim
      ' A blank or whitespace-only name cancels the save.
      If StyNam <> "" Then
         Dim SavSty As Boolean = True
         Dim StyPth As String = My.Application.Info.DirectoryPath & _
         "\Data\" & StyNam & ".WSS"
         If System.IO.File.Exists(StyPth) = True Then
            ' GetAttr returns a bit mask, so the read-only bit is tested with And.
            If (GetAttr(StyPth) And vbReadOnly) <> 0 Then
               MsgBox("Selected file exists and is read-only! ", _
               MsgBoxStyle.Exclamation, Text)
               SavSty = False
            End If
         End If
         If SavSty = True Then
            Dim SetDic As Dictionary(Of String, String) = GetControls()
            ' The list is updated only when the write reports success. Items.Contains prevents a
            ' duplicate entry for an overwritten style.
            If AppSupport.SettingsWrite(StyPth, SetDic) = True Then
               If StyLst.Items.Contains(StyNam) = False Then
                  StyLst.Items.Add(StyNam)
               End If
               ' This lets the list show the new name without triggering a reload.
               IsInitializing = True
               StyLst.Text = StyNam
               IsInitializing = False
            End If
         End If
      End If
   End Sub
   Private Sub StyLst_SelectedIndexChanged(ByVal sender As System.Object,
                                           ByVal e As System.EventArgs) _
   Handles StyLst.SelectedIndexChanged
      If IsInitializing = False Then
         ' FindStyleByName supplies the path to read.
         Dim StyPth As String = AppSupport.FindStyleByName(StyLst.Text, "WSS")
         Dim SetDic As Dictionary(Of String, String) = _
         AppSupport.SettingsRead(StyPth)
         SetControls(SetDic)
         ' Save and Delete are enabled only when the style's file is in the application's Data
         ' folder.
         If IO.File.Exists(My.Application.Info.DirectoryPath & "\Data\" & StyLst.Text & ".WSS") = False Then
            StySaveExt.Enabled = False
            StyKillExt.Enabled = False
         Else
            StySaveExt.Enabled = True
            StyKillExt.Enabled = True
         End If
      End If
   End Sub
   Private Sub WrpCol_CheckedChanged(ByVal sender As System.Object,
                                     ByVal e As System.EventArgs) _
   Handles WrpCol.CheckedChanged
      ' Unchecking disables the height and gap inputs and paints them in the form colour. Checking
      ' restores StyLst's back colour, so the boxes follow the dark or light theme set on load.
      If WrpCol.Checked = False Then
         WrapDistLbl.Enabled = False
         WrpHgt.Enabled = False
         WrpHgt.BackColor = Me.BackColor
         WrpHgtPik.Enabled = False
         WrapGapLbl.Enabled = False
         WrpGap.Enabled = False
         WrpGap.BackColor = Me.BackColor
         WrpGapPik.Enabled = False
      Else
         WrapDistLbl.Enabled = True
         WrpHgt.Enabled = True
         WrpHgt.BackColor = StyLst.BackColor
         WrpHgtPik.Enabled = True
         WrapGapLbl.Enabled = True
         WrpGap.Enabled = True
         WrpGap.BackColor = StyLst.BackColor
         WrpGapPik.Enabled = True
      End If
   End Sub
   Private Sub WrpGap_Validating(sender As Object, _
                                 e As System.ComponentModel.CancelEventArgs) _
   Handles WrpGap.Validating
      If WrpGap.Text.Length > 0 Then
         If WrpGap.Text.Contains("/") Then
            Dim Segs As New List(Of String)(WrpGap.Text.Split("/"c))
            Dim NewVal As Double = SupExtStrings.ToDouble(Segs(0)) / SupExtStrings.ToDouble(Segs(1))
            WrpGap.Text = NewVal.ToString("0.0000")
         End If
      End If
   End Sub
   Private Sub WrpGapPik_Click(ByVal sender As System.Object, _
           ByVal e As System.EventArgs) Handles WrpGapPik.Click
      ' Hide, prompt and show again, filling WrpGap with a positive distance.
      SupExtEditor.FormHide(SupExtEditor.ActEdt(), Me, False)
      Dim PromptOptions As New PromptDistanceOptions _
      (vbCrLf & "DS> Wrap Gap Distance:")
      PromptOptions.AllowZero = False
      PromptOptions.AllowNegative = False
      Dim PromptResult As PromptDoubleResult = _
      SupExtEditor.ActEdt().GetDistance(PromptOptions)
      If PromptResult.Status() = PromptStatus.OK Then
         WrpGap.Text = PromptResult.Value.ToString("0.0000")
      End If
      SupExtEditor.FormShow(SupExtEditor.ActEdt(), Me, False)
   End Sub
   Private Sub WrpHgt_Validating(sender As Object, _
                                 e As System.ComponentModel.CancelEventArgs) _
   Handles WrpHgt.Validating
      If WrpHgt.Text.Length > 0 Then
         If WrpHgt.Text.Contains("/") Then
            ' Same fraction conversion as WrpGap.
            Dim Segs As New List(Of String)(WrpHgt.Text.Split("/"c))
            Dim NewVal As Double = SupExtStrings.ToDouble(Segs(0)) / SupExtStrings.ToDouble(Segs(1))
            WrpHgt.Text = NewVal.ToString("0.0000")
         End If
      End If
   End Sub
   Private Sub WrpHgtPik_Click(ByVal sender As System.Object, _
           ByVal e As System.EventArgs) Handles WrpHgtPik.Click
      ' Hide, prompt and show again, filling WrpHgt.
      SupExtEditor.FormHide(SupExtEditor.ActEdt(), Me, False)
      Dim PromptOptions As New PromptDistanceOptions _
      (vbCrLf & "DS> Wrap Column Height:")
      PromptOptions.AllowZero = False
      PromptOptions.AllowNegative = False
      Dim PromptResult As PromptDoubleResult = _
      SupExtEditor.ActEdt().GetDistance(PromptOptions)
      If PromptResult.Status() = PromptStatus.OK Then
         WrpHgt.Text = PromptResult.Value.ToString("0.0000")
      End If
      SupExtEditor.FormShow(SupExtEditor.ActEdt(), Me, False)
   End Sub
   ''' <summary>
   ''' Empties every setting control except StyLst, after a style file is deleted.
   ''' </summary>
   Private Sub ClearControls()
      OvrSiz.Text = ""
      PagWid.Text = ""
      LinSpc.Text = ""
      TabScl.Text = ""
      ColScl.Text = ""
      WrdFnt.Text = ""
      ImgInd.Text = ""
      ImgScl.Text = ""
      InsLay.Text = ""
      OvrFnt.Text = ""
      WrpCol.Checked = False
      WrpHgt.Text = ""
      WrpGap.Text = ""
   End Sub
   ''' <summary>
   ''' Each key is the name of the control it came from, and SetControls reads back the same 13
   ''' keys. WrpCol is stored as Boolean.ToString text, "True" or "False".
   ''' </summary>
   Private Function GetControls() As Dictionary(Of String, String)
      Dim GetDic As New Dictionary(Of String, String)
      GetDic.Add("OvrSiz", OvrSiz.Text)
      GetDic.Add("PagWid", PagWid.Text)
      GetDic.Add("LinSpc", LinSpc.Text)
      GetDic.Add("TabScl", TabScl.Text)
      GetDic.Add("ImgInd", ImgInd.Text)
      GetDic.Add("ImgScl", ImgScl.Text)
      GetDic.Add("ColScl", ColScl.Text)
      GetDic.Add("WrdFnt", WrdFnt.Text)
      GetDic.Add("InsLay", InsLay.Text)
      GetDic.Add("OvrFnt", OvrFnt.Text)
      GetDic.Add("WrpCol", WrpCol.Checked.ToString)
      GetDic.Add("WrpHgt", WrpHgt.Text)
      GetDic.Add("WrpGap", WrpGap.Text)
      Return GetDic
   End Function
   ''' <summary>
   ''' Item throws if a key is missing, so the dictionary must hold all 13 keys that GetControls
   ''' writes.
   ''' </summary>
   Private Sub SetControls(ByVal SetDic As Dictionary(Of String, String))
      OvrSiz.Text = SetDic.Item("OvrSiz")
      PagWid.Text = SetDic.Item("PagWid")
      LinSpc.Text = SetDic.Item("LinSpc")
      TabScl.Text = SetDic.Item("TabScl")
      ImgInd.Text = SetDic.Item("ImgInd")
      ImgScl.Text = SetDic.Item("ImgScl")
      ColScl.Text = SetDic.Item("ColScl")
      OvrFnt.Text = SetDic.Item("OvrFnt")
      WrdFnt.Text = SetDic.Item("WrdFnt")
      InsLay.Text = SetDic.Item("InsLay")
      ' Setting Checked runs WrpCol_CheckedChanged only when the value actually changes.
      WrpCol.Checked = SupExtStrings.ToBoolean(SetDic.Item("WrpCol"))
      WrpHgt.Text = SetDic.Item("WrpHgt")
      WrpGap.Text = SetDic.Item("WrpGap")
   End Sub
End Class
