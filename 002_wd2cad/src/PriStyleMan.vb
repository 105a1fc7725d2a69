''' <summary>
''' Manages named sets of text-layout settings stored as ".WSS" files in the application's Data
''' folder. On load the style list is filled from AppSupport.FindStylesAll and its first entry is
''' selected. That selection change reads the style's settings and copies them into the fields
''' through SetControls, while saving builds the reverse dictionary with GetControls, so both must
''' use the same thirteen keys. The pick buttons hide the form, ask the CAD editor for a positive
''' distance, then show it again. IsInitializing is the only state shared between handlers, and it
''' is set only around a selection change made by code.
''' </summary>
Public Class PriStyleMan

    ''' <summary>
    ''' While True, StyLst_SelectedIndexChanged returns at once, so a selection made by code does
    ''' not reload the fields from disk; StySaveExt_Click sets it only while selecting the name it
    ''' has just saved.
    ''' </summary>
    Dim IsInitializing As Boolean = False
    ' ********************************************************************
    ' IMAGE INDENT CONTROL
    ' ********************************************************************
    Private Sub ImgPik_Click(ByVal sender As Object,
                         ByVal e As EventArgs) Handles ImgPik.Click
        ' The form is hidden so the user can pick points in the drawing, and FormShow runs whether
        ' the prompt succeeds or is cancelled.
        Call SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)
        Dim PromptOptions As New IntelliCAD.EditorInput.PromptDistanceOptions(vbCrLf & "DS> Image Indent:")
        With PromptOptions
            .AllowZero = False
            .AllowNegative = False
        End With
        Dim PromptResult As IntelliCAD.EditorInput.PromptDoubleResult = SupExtEditor.ActEdt.GetDistance(PromptOptions)
        ' Only an OK result is written, so cancelling leaves the previous text; a picked distance
        ' of 1.5 is shown as "1.5000".
        If PromptResult.Status = IntelliCAD.EditorInput.PromptStatus.OK Then
            ImgInd.Text = PromptResult.Value.ToString("0.0000")
        End If
        Call SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)
    End Sub


    ' ********************************************************************
    ' LAYER SELECTION CONTROL
    ' ********************************************************************
    Private Sub InsSel_Click(ByVal sender As Object,
                         ByVal e As EventArgs) Handles LaySel.Click
        ' The layer names are read inside a transaction on the active database, and it is
        ' committed whether or not a layer is chosen.
        Using Trans As Teigha.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            Dim LayLst As New List(Of String)
            LayLst.AddRange(SupExtDatabase.LayerList(SupExtDatabase.ActDbs, False).ToArray)
            If LayLst.Count > 0 Then
                Dim SelLay As String = GenSelectMod.SelectItem("Select Layer", LayLst, False)
                ' An empty return from SelectItem leaves the current layer text unchanged.
                If SelLay.Length > 0 Then InsLay.Text = SelLay
            End If
            Trans.Commit()
        End Using
    End Sub

    ' ********************************************************************
    ' SCREEN KEY IMPLEMENTATION
    ' ********************************************************************
    Private Sub MainForm_KeyDown(ByVal sender As Object,
                             ByVal e As KeyEventArgs) Handles Me.KeyDown
        ' This sees Escape even when a child control has focus, because Load sets KeyPreview at
        ' its end.
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    ' ********************************************************************
    ' FORM INITIALIZATION
    ' ********************************************************************
    Private Sub MainForm_Load(ByVal sender As Object,
                          ByVal e As EventArgs) Handles MyBase.Load
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt) Then SupExtControls.SetDark(Me)
        Dim LstSty As List(Of String) = AppSupport.FindStylesAll("WSS")
        For Each CurSty As String In LstSty
            ' Only the bare file name is listed, and the other handlers rebuild the path from this
            ' text, so the displayed name is also the file key.
            StyLst.Items.Add(IO.Path.GetFileNameWithoutExtension(CurSty))
        Next
        ' Selecting the first entry raises SelectedIndexChanged while IsInitializing is False,
        ' which loads that style into the fields.
        StyLst.SelectedIndex = 0
        '
        ' Gather a list of the drawing's style names
        '
        Dim LstOvr As New List(Of String)
        Using Trans As Teigha.DatabaseServices.Transaction = SupExtDatabase.ActDbs.TransactionManager.StartTransaction
            LstOvr.AddRange(SupExtDatabase.StyleList(SupExtDatabase.ActDbs, False).ToArray)
            LstOvr.Sort()
            ' The blank entry is added after sorting, so it stays last and gives the user a way to
            ' choose no override font.
            LstOvr.Add("")
            OvrFnt.Items.AddRange(LstOvr.ToArray)
            Trans.Commit()
        End Using
        Me.KeyPreview = True
    End Sub

    Private Sub MainForm_VisibleChanged(ByVal sender As Object,
                                        ByVal e As EventArgs) Handles Me.VisibleChanged
        ' The check runs only when the form becomes visible, not when it is hidden by a pick.
        If Not Visible Then Exit Sub
        Dim IsIn As Boolean = False
        For Each CurScr As Screen In Screen.AllScreens
            ' The whole form rectangle must lie inside one screen's working area; a form
            ' straddling two monitors counts as outside and is recentred over its parent.
            If CurScr.WorkingArea.Contains(New Rectangle(Left, Top, Width, Height)) Then
                IsIn = True : Exit For
            End If
        Next
        If Not IsIn Then Call CenterToParent()
    End Sub


    ' ********************************************************************
    ' OVERRIDE SIZE VALIDATION
    ' ********************************************************************
    Private Sub OvrSiz_Validating(ByVal sender As Object,
                                  ByVal e As ComponentModel.CancelEventArgs) Handles OvrSiz.Validating
        ' A fraction is turned into a decimal: "3/8" gives Val("3")/Val("8") = 0.375, shown as
        ' "0.375000". Only the first two segments count, so "1/2/4" gives 0.5.
        If OvrSiz.Text.Length > 0 AndAlso OvrSiz.Text.Contains("/") Then
            Dim Segs() As String = Split(OvrSiz.Text, "/")
            Dim NewVal As Double = Val(Segs(0)) / Val(Segs(1))
            OvrSiz.Text = Format(NewVal, "0.000000")
        End If
    End Sub

    ' ********************************************************************
    ' PAGE WIDTH CONTROL
    ' ********************************************************************
    Private Sub PagPik_Click(ByVal sender As Object,
                             ByVal e As EventArgs) Handles PagPik.Click
        Call SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)
        Dim PromptOptions As New IntelliCAD.EditorInput.PromptDistanceOptions(vbCrLf & "DS> Page Width:")
        With PromptOptions
            .AllowZero = False
            .AllowNegative = False
        End With
        Dim PromptResult As IntelliCAD.EditorInput.PromptDoubleResult = SupExtEditor.ActEdt.GetDistance(PromptOptions)
        ' As with the indent pick, only an OK result replaces the width, formatted to four
        ' decimals.
        If PromptResult.Status = IntelliCAD.EditorInput.PromptStatus.OK Then
            PagWid.Text = PromptResult.Value.ToString("0.0000")
        End If
        Call SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)
    End Sub

    ' ********************************************************************
    ' HELP DISPLAY
    ' ********************************************************************
    Private Sub ShoHlp_Click(ByVal sender As Object,
                             ByVal e As EventArgs) Handles ShoHlp.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt, "styleman.htm")
    End Sub

    ' ********************************************************************
    ' EXTERNAL STYLE KILL CONTROL
    ' ********************************************************************
    Private Sub StyKillExt_Click(ByVal sender As Object,
                              ByVal e As EventArgs) Handles StyKillExt.Click
        ' The "!defaults" style cannot be deleted, and the comparison ignores case.
        If LCase(StyLst.Text) <> "!defaults" Then
            Dim StyPth As String = My.Application.Info.DirectoryPath & "\Data\" & StyLst.Text & ".WSS"
            ' A style without a file in the Data folder is left alone, and no message is shown.
            If IO.File.Exists(StyPth) Then
                IO.File.Delete(StyPth)
                StyLst.Items.Remove(StyLst.SelectedItem)
                ' The fields are emptied because the deleted style no longer backs them.
                Call ClearControls()
            End If
        Else
            Call MsgBox("Cannot Delete Default Style", MsgBoxStyle.Exclamation, Text)
            Exit Sub
        End If
    End Sub

    ' ********************************************************************
    ' EXTERNAL STYLE SAVE CONROL
    ' ********************************************************************
    Private Sub StySaveExt_Click(ByVal sender As Object,
                              ByVal e As EventArgs) Handles StySaveExt.Click
        ' The prompt offers the current style name as the default, and the answer is trimmed.
        Dim StyNam As String = GenInputMod.InputWindow("Enter the name to use for the external style file.  Do not include an extension, the application will append its own.",
                                                    "Save Style", StyLst.Text, SupGenForms.Center(SupExtEditor.WindowsRect(SupExtEditor.ActEdt))).Trim
        ' An empty or all-blank answer saves nothing.
        If StyNam = "" Then Exit Sub

        Dim SavSty As Boolean = True
        ' The same ".WSS" as the style search, the delete and the existence check use: file names
        ' keep their case where the system does not ignore it.
        Dim StyPth As String = My.Application.Info.DirectoryPath & "\Data\" & StyNam & ".WSS"

        If IO.File.Exists(StyPth) Then
            ' An existing read-only file blocks the save with a message; any other existing file
            ' is passed to SettingsWrite at the same path.
            If GetAttr(StyPth) And FileAttribute.ReadOnly Then
                Call MsgBox("Selected file exists and is read-only! ", MsgBoxStyle.Exclamation, Text)
                SavSty = False
            End If
        End If

        If SavSty Then
            Dim SetDic As Dictionary(Of String, String) = GetControls()
            If AppSupport.SettingsWrite(StyPth, SetDic) = True Then
                ' Items.Contains matches strings exactly, so a name that differs from a listed one
                ' only in case is added as a separate entry.
                If StyLst.Items.Contains(StyNam) = False Then
                    StyLst.Items.Add(StyNam)
                End If
                ' Selecting the saved name without this guard would reload the file just written
                ' and re-run the Save/Delete enabling.
                IsInitializing = True
                StyLst.Text = StyNam
                IsInitializing = False
            End If
        End If
    End Sub

    ' ********************************************************************
    ' SELECTION CHANGED NOTIFICATION
    ' ********************************************************************
    Private Sub StyLst_SelectedIndexChanged(ByVal sender As Object,
                                            ByVal e As EventArgs) Handles StyLst.SelectedIndexChanged
        If IsInitializing Then Exit Sub
        ' The settings come from the path FindStyleByName returns, but the check below looks only
        ' in the Data folder. A style loaded from elsewhere therefore keeps Save and Delete
        ' disabled.
        Dim SetDic As Dictionary(Of String, String) = AppSupport.SettingsRead(AppSupport.FindStyleByName(StyLst.Text, "WSS"))
        Call SetControls(SetDic)

        ' Save and Delete are enabled only when the selected name has a file in the Data folder.
        If IO.File.Exists(My.Application.Info.DirectoryPath & "\Data\" & StyLst.Text & ".WSS") Then
            StySaveExt.Enabled = True
            StyKillExt.Enabled = True
        Else
            StySaveExt.Enabled = False
            StyKillExt.Enabled = False
        End If
    End Sub

    ' ********************************************************************
    ' WRAP COLUMN ENABLE
    ' ********************************************************************
    Private Sub WrpCol_CheckedChanged(ByVal sender As Object,
                                      ByVal e As EventArgs) Handles WrpCol.CheckedChanged
        ' Disabled wrap boxes take the form's back colour and enabled ones take StyLst's, so they
        ' look inactive under both light and dark themes. This handler also runs when SetControls
        ' or ClearControls changes the check.
        If WrpCol.Checked = False Then
            WrapDistLbl.Enabled = False
            WrpHgt.Enabled = False : WrpHgt.BackColor = Me.BackColor
            WrpHgtPik.Enabled = False
            WrapGapLbl.Enabled = False
            WrpGap.Enabled = False : WrpGap.BackColor = Me.BackColor
            WrpGapPik.Enabled = False
        Else
            WrapDistLbl.Enabled = True
            WrpHgt.Enabled = True : WrpHgt.BackColor = StyLst.BackColor
            WrpHgtPik.Enabled = True
            WrapGapLbl.Enabled = True
            WrpGap.Enabled = True : WrpGap.BackColor = StyLst.BackColor
            WrpGapPik.Enabled = True
        End If
    End Sub

    ' ********************************************************************
    ' GAP DISTANCE VALIDATION
    ' ********************************************************************
    Private Sub WrpGap_Validating(ByVal sender As Object,
                                  ByVal e As ComponentModel.CancelEventArgs) Handles WrpGap.Validating
        If WrpGap.Text.Length > 0 AndAlso WrpGap.Text.Contains("/") Then
            Dim Segs As New List(Of String)(WrpGap.Text.Split("/"c))
            Dim NewVal As Double = SupExtStrings.ToDouble(Segs.Item(0)) / SupExtStrings.ToDouble(Segs.Item(1))
            WrpGap.Text = NewVal.ToString("0.0000")
        End If
    End Sub

    ' ********************************************************************
    ' WRAP DISTANCE PICK CONTROL
    ' ********************************************************************
    Private Sub WrpGapPik_Click(ByVal sender As Object,
                                ByVal e As EventArgs) Handles WrpGapPik.Click
        Call SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)
        Dim PromptOptions As New IntelliCAD.EditorInput.PromptDistanceOptions(vbCrLf & "DS> Wrap Gap Distance:")
        With PromptOptions
            .AllowZero = False
            .AllowNegative = False
        End With
        Dim PromptResult As IntelliCAD.EditorInput.PromptDoubleResult = SupExtEditor.ActEdt.GetDistance(PromptOptions)
        If PromptResult.Status = IntelliCAD.EditorInput.PromptStatus.OK Then
            ' A picked gap replaces the text only on an OK result.
            WrpGap.Text = PromptResult.Value.ToString("0.0000")
        End If
        Call SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)
    End Sub

    ' ********************************************************************
    ' WRAP HEIGHT VALIDATION
    ' ********************************************************************
    Private Sub WrpHgt_Validating(ByVal sender As Object,
                                  ByVal e As ComponentModel.CancelEventArgs) Handles WrpHgt.Validating
        ' Converts a fraction as the gap box does, so "5/2" becomes "2.5000".
        If WrpHgt.Text.Length > 0 AndAlso WrpHgt.Text.Contains("/") Then
            Dim Segs As New List(Of String)(WrpHgt.Text.Split("/"c))
            Dim NewVal As Double = SupExtStrings.ToDouble(Segs.Item(0)) / SupExtStrings.ToDouble(Segs.Item(1))
            WrpHgt.Text = NewVal.ToString("0.0000")
        End If
    End Sub

    ' ********************************************************************
    ' WRAP HEIGHT PICK CONTROL
    ' ********************************************************************
    Private Sub WrpHgtPik_Click(ByVal sender As Object,
                                ByVal e As EventArgs) Handles WrpHgtPik.Click
        Call SupExtEditor.FormHide(SupExtEditor.ActEdt, Me, False)
        Dim PromptOptions As New IntelliCAD.EditorInput.PromptDistanceOptions(vbCrLf & "DS> Wrap Column Height:")
        With PromptOptions
            .AllowZero = False
            .AllowNegative = False
        End With
        Dim PromptResult As IntelliCAD.EditorInput.PromptDoubleResult = SupExtEditor.ActEdt.GetDistance(PromptOptions)
        If PromptResult.Status = IntelliCAD.EditorInput.PromptStatus.OK Then
            ' A picked height replaces the text only on an OK result.
            WrpHgt.Text = PromptResult.Value.ToString("0.0000")
        End If
        Call SupExtEditor.FormShow(SupExtEditor.ActEdt, Me, False)
    End Sub


    ' ********************************************************************
    ' CLEAR CONTROLS
    ' ********************************************************************
    Private Sub ClearControls()
        ' These are the same fields that GetControls saves and SetControls loads.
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
        ' Unchecking the wrap box also disables the height and gap fields through
        ' WrpCol_CheckedChanged, if the box was checked.
        WrpCol.Checked = False
        WrpHgt.Text = ""
        WrpGap.Text = ""
    End Sub

    ' ********************************************************************
    ' GET CONTROL SETTINGS
    ' ********************************************************************
    Private Function GetControls() As Dictionary(Of String, String)
        ' These keys must match those SetControls reads. WrpCol is stored as Boolean.ToString
        ' ("True" or "False"), and SetControls reads it back with ToBoolean.
        Return New Dictionary(Of String, String) From {
            {"OvrSiz", OvrSiz.Text},
            {"PagWid", PagWid.Text},
            {"LinSpc", LinSpc.Text},
            {"TabScl", TabScl.Text},
            {"ImgInd", ImgInd.Text},
            {"ImgScl", ImgScl.Text},
            {"ColScl", ColScl.Text},
            {"WrdFnt", WrdFnt.Text},
            {"InsLay", InsLay.Text},
            {"OvrFnt", OvrFnt.Text},
            {"WrpCol", WrpCol.Checked.ToString},
            {"WrpHgt", WrpHgt.Text},
            {"WrpGap", WrpGap.Text}
        }
    End Function

    ' ********************************************************************
    ' SET CONTROL SETTINGS
    ' ********************************************************************
    Private Sub SetControls(ByVal SetDic As Dictionary(Of String, String))
        ' Every key except OvrFnt is read with the indexer, so a settings dictionary without one
        ' of them raises KeyNotFoundException.
        OvrSiz.Text = SetDic("OvrSiz")
        PagWid.Text = SetDic("PagWid")
        LinSpc.Text = SetDic("LinSpc")
        TabScl.Text = SetDic("TabScl")
        ImgInd.Text = SetDic("ImgInd")
        ImgScl.Text = SetDic("ImgScl")
        ColScl.Text = SetDic("ColScl")
        WrdFnt.Text = SetDic("WrdFnt")
        InsLay.Text = SetDic("InsLay")
        ' OvrFnt is optional, and when it is absent the font box keeps whatever text it already
        ' had.
        If SetDic.ContainsKey("OvrFnt") Then OvrFnt.Text = SetDic("OvrFnt")
        ' Setting Checked here enables or disables the wrap fields before their values are filled
        ' in below.
        WrpCol.Checked = SupExtStrings.ToBoolean(SetDic("WrpCol"))
        WrpHgt.Text = SetDic("WrpHgt")
        WrpGap.Text = SetDic("WrpGap")
    End Sub

End Class
