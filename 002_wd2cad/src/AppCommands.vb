' Registers the plugin's commands with the CAD host through CommandMethod attributes. WDCUI keeps
' the partial menu in step with a copy under the roaming root folder. Every other command first
' calls VersionSupported() and does nothing when it returns false. Past that check, the commands
' open a modal dialog, draw a circle by dragging, or hand off to the export routines in the Sec
' modules, which read the drawing and pass a table or grid to Word through WordComDriver.
Imports IntelliCAD.ApplicationServices
Imports IntelliCAD.EditorInput
Imports Teigha.DatabaseServices
Imports Teigha.Runtime

Public Class AppCommands

    <CommandMethod("WDCUI")>
    Public Shared Sub WDCUI()

        Dim MnuDir As String = My.Application.Info.DirectoryPath & "\"
        Dim MnuNam As String = My.Application.Info.ProductName
        ' Hosts whose VersionNum is 9.0 or higher get the .cuix file and older ones get .cui; the
        ' same extension is used for both the shipped file and the roaming copy.
        Dim MnuExt As String = IIf(VersionNum(ActEdt) >= 9.0, ".cuix", ".cui")
        Dim InpMnu As String = My.Application.Info.DirectoryPath & "\" & MnuNam & MnuExt
        ' OutMnu is the menu copy under the folder named by ROAMABLEROOTPREFIX, while InpMnu is
        ' the one beside the assembly.
        Dim OutMnu As String = CStr(Core.Application.GetSystemVariable("ROAMABLEROOTPREFIX")) & "\" & MnuNam & MnuExt

        If System.IO.File.Exists(InpMnu) AndAlso System.IO.File.Exists(OutMnu) Then
            Dim InpDat As DateTime = System.IO.File.GetLastWriteTime(InpMnu)
            Dim OutDat As DateTime = System.IO.File.GetLastWriteTime(OutMnu)
            Dim DatDif As TimeSpan = InpDat.Subtract(OutDat)
            ' Any difference in write time counts, in either direction. Files one second apart
            ' give TotalHours of about 0.00028, which is above zero, so the menu is unloaded and
            ' the roaming copy deleted.
            If Math.Abs(DatDif.TotalHours) > 0 Then
                ' The menu is unloaded before its roaming copy is deleted, so the
                ' IsPartialMenuLoaded check below finds it unloaded and loads it again.
                Application.UnloadPartialMenu(MnuNam)
                System.IO.File.Delete(OutMnu)
            End If
        End If

        If Not Core.Application.IsPartialMenuLoaded(MnuNam) Then
            ' Loading uses the file beside the assembly, not OutMnu; when the menu is already
            ' loaded nothing is done.
            Application.LoadPartialMenu(MnuDir & MnuNam & MnuExt)
        End If

    End Sub

    <CommandMethod("WD2CADCJ")>
    Public Shared Sub WD2CADCJ()
        If VersionSupported() Then
            Dim ActDoc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim PntRsl As PromptPointResult = ActDoc.Editor.GetPoint(vbCrLf & "DS> Circle Center:")
            If PntRsl.Status = PromptStatus.OK Then
                ' The circle starts with radius 1 and is added only when the drag ends OK.
                Dim JigCir As New Circle(PntRsl.Value, Teigha.Geometry.Vector3d.ZAxis, 1.0)
                If ActDoc.Editor.Drag(New CircleJig(JigCir)).Status = PromptStatus.OK Then
                    Using ActTrn As Transaction = ActDoc.Database.TransactionManager.StartTransaction()
                        ' CurrentSpaceId is the space the user is working in, model space or the
                        ' active layout, so the circle goes where it was dragged.
                        Dim CurSpc As BlockTableRecord = ActTrn.GetObject(ActDoc.Database.CurrentSpaceId, OpenMode.ForWrite)
                        ' SetDatabaseDefaults gives the new circle the drawing's current layer,
                        ' color and other defaults before it is appended.
                        JigCir.SetDatabaseDefaults()
                        CurSpc.AppendEntity(JigCir)
                        ActTrn.AddNewlyCreatedDBObject(JigCir, True)
                        ActTrn.Commit()
                    End Using
                End If
            End If
        End If
    End Sub

    <CommandMethod("WD2CADCN")>
    Public Shared Sub WD2CADCN()
        If VersionSupported() Then
            Application.ShowModalDialog(New PriCreateNew)
        End If
    End Sub

    <CommandMethod("WD2CADDE")>
    Public Shared Sub WD2CADDE()
        If VersionSupported() Then
            Application.ShowModalDialog(New AppDefaults)
        End If
    End Sub

    <CommandMethod("WD2CADEP")>
    Public Shared Sub WD2CADEP()

        If VersionSupported() Then
            Dim EntOpt As New PromptEntityOptions(vbCrLf & "DS> Select Object to Modify Properties:")
            EntOpt.SetRejectMessage(vbCrLf & "Select only insert objects !!!")
            EntOpt.AddAllowedClass(GetType(BlockReference), True)
            Dim EntRsl As PromptEntityResult = ActEdt.GetEntity(EntOpt)
            If EntRsl.Status = PromptStatus.OK Then
                ' AppPrcLst is cleared so that it holds only the picked insert while PriProperties
                ' is shown.
                PriSupport.AppPrcLst.Clear()
                PriSupport.AppPrcLst.Add(EntRsl.ObjectId)
                Application.ShowModalDialog(New PriProperties)
                ' UpdateCollection runs only if AppPrcLst still holds entries once the dialog has
                ' closed.
                If PriSupport.AppPrcLst.Count > 0 Then PriSupport.UpdateCollection()
            End If
        End If
    End Sub

    <CommandMethod("WD2CADLE")>
    Public Shared Sub WD2CADLE()
        If VersionSupported() Then PriLaunch.LaunchAppDoc()
    End Sub

    <CommandMethod("WD2CADMG")>
    Public Shared Sub WD2CADMG()
        If VersionSupported() Then Application.ShowModalDialog(New PriManager)
    End Sub

    <CommandMethod("WD2CADSM")>
    Public Shared Sub WD2CADSM()
        If VersionSupported() Then Application.ShowModalDialog(New PriStyleMan)
    End Sub

    <CommandMethod("WD2CADUD")>
    Public Shared Sub WD2CADUD()
        If VersionSupported() Then Application.ShowModalDialog(New PriDwgUpdate)
    End Sub

    <CommandMethod("WD2CADUS")>
    Public Shared Sub WD2CADUS()
        If VersionSupported() Then PriSupport.UpdateDrawing(False)
    End Sub

    <CommandMethod("WD2CADHLP")>
    Public Shared Sub WD2CADHLP()
        If VersionSupported() Then
            Dim Pth1 As String = My.Application.Info.DirectoryPath
            ' InStrRev gives the 1-based position of the last backslash, so the substring keeps
            ' that backslash. For C:\A\B the position is 5, which gives C:\A\ and then C:\A\Help\
            ' plus the product name and .htm.
            Dim Pth2 As String = Pth1.Substring(0, InStrRev(Pth1, "\")) & "Help\" & My.Application.Info.ProductName & ".htm"
            ' Process.Start hands the .htm path to the shell, which opens it in the program
            ' associated with that extension.
            Process.Start(Pth2)
        End If
    End Sub

    <CommandMethod("WD2CADVER")>
    Public Shared Sub WD2CADVER()
        If VersionSupported() Then Application.ShowModalDialog(New AppAbout)
    End Sub

    <CommandMethod("WD2CADTAE")>
    Public Shared Sub WD2CADTAE()
        If VersionSupported() Then AnnoExportSub()
    End Sub

    <CommandMethod("WD2CADTBE")>
    Public Shared Sub WD2CADTBE()
        If VersionSupported() Then AttrExportSub()
    End Sub

    <CommandMethod("WD2CADTED")>
    Public Shared Sub WD2CADTED()
        If VersionSupported() Then Application.ShowModalDialog(New SecWmfExport)
    End Sub

    <CommandMethod("WD2CADTPE")>
    Public Shared Sub WD2CADTPE()
        If VersionSupported() Then PointExportSub()
    End Sub

    <CommandMethod("WD2CADTRP")>
    Public Shared Sub WD2CADTRP()
        If VersionSupported() Then LayerExportSub()
    End Sub

    <CommandMethod("WD2CADTTE")>
    Public Shared Sub WD2CADTTE()
        If VersionSupported() Then TableExportSub()
    End Sub

End Class
