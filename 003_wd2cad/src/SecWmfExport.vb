' Dialog that has the user select TEXT and MTEXT objects in the active drawing, writes them to a
' temporary WMF file and inserts that metafile into Word through a COM driver, using the scales
' and rotation entered on the form. The Accept handler runs the whole chain and then closes the
' form. The other handlers apply a dark theme when the editor uses one, close on Escape or Cancel,
' keep the form visible on a monitor and open the help page.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Imports System.Collections.Generic
Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms


Public Class SecWmfExport

    Private Sub Accept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Accept.Click

        Dim selist As New List(Of TypedValue)
        ' DxfCode.Start filters on entity type, and the comma-separated list matches either type.
        selist.Add(New TypedValue(DxfCode.Start, "TEXT,MTEXT"))
        Call SupExtEditor.EchoString(SupExtEditor.ActEdt(), "DS> Select a Rectangular Array of Text/Mtext ...", True)
        Dim sfilter As New SelectionFilter(selist.ToArray)
        Dim selres As PromptSelectionResult = SupExtEditor.ActEdt().GetSelection(sfilter)
        If selres.Status = PromptStatus.OK Then
            Dim WmfFil As String = Path.GetTempPath + "\tempfile.wmf"
            ' The export runs inside this transaction, which is committed whether or not the
            ' export succeeds.
            Using LclTrn As Transaction = SupExtDatabase.ActDbs().TransactionManager.StartTransaction()
                If GenMetafile.ExportWMF(New List(Of ObjectId)(selres.Value.GetObjectIds), WmfFil, True) Then
                    Using leWord As New WordComDriver(0, True)
                        If leWord.Connected() Then
                            ' Vertical scale, then horizontal scale, are parsed from the text
                            ' boxes; the rotation comes from RotAng.
                            leWord.AddMetafile(WmfFil, VerScl.Text.ToDouble(), HorScl.Text.ToDouble(), RotAng.Value)
                        Else
                            ' When the connection fails, the driver's last error goes to the
                            ' command line before the message box.
                            Call SupExtEditor.EchoString(SupExtEditor.ActEdt(), leWord.LastError, True)
                            MsgBox("Word Does Not Appear Ready", MsgBoxStyle.Exclamation, "WD2CAD Error")
                        End If
                    End Using
                End If
                LclTrn.Commit()
            End Using
            ' File.Delete does not throw when the file is absent, so a failed export does not fail
            ' here.
            File.Delete(WmfFil)
        End If

        Me.Close()
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub MainForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub MainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If SupExtEditor.DarkTheme(SupExtEditor.ActEdt()) Then SupExtControls.SetDark(Me)
        ' KeyPreview sends keys to the form before the focused control, so Escape closes it from
        ' any field.
        KeyPreview = True
    End Sub

    Private Sub MainForm_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Visible Then
            Dim onScreen As Boolean = False
            For Each scrn As Screen In Screen.AllScreens
                ' The whole rectangle must fit inside one screen's working area, so a form that
                ' straddles two monitors is recentred.
                If scrn.WorkingArea.Contains(New Rectangle(Left, Top, Width, Height)) Then
                    onScreen = True : Exit For
                End If
            Next
            If Not onScreen Then CenterToParent()
        End If
    End Sub

    Private Sub HelpShow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpShow.Click
        SupExtEditor.ShowHelp(SupExtEditor.ActEdt(), "dwgexport.htm")
    End Sub

End Class
