' Registers the plug-in's AutoCAD commands. Every command except WDCUI first checks
' VersionSupported and then opens a modal dialog or calls a shared routine. WDCUI reloads the menu
' group named after the product, and WD2CADEP passes the picked block to its properties dialog
' through the shared AppPrcLst list.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Windows
Imports System.IO
Imports System.Math
Imports Autodesk.AutoCAD.Colors
Imports System.Security


Public Class AppCommands

    ''' <summary>
    ''' Reloads the menu group: any group already loaded under the product name is unloaded before
    ''' the file is loaded again and its menus are put in the menu bar.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.CommandMethodAttribute("WDCUI")> _
    Public Shared Sub WDCUI()

        Dim cuiPath As String = ""
        Dim cuiExt As String = ""
        Dim ActCui As Object = Nothing
        Dim appName As String = My.Application.Info.ProductName
        Dim MyMenuGroup As Object

        ' Check that a local CUI is already loaded, and if so, unload it first

        For Each MyMenuGroup In Application.AcadApplication.MenuGroups
            ' The names are compared case-insensitively, and the first match ends the search.
            If MyMenuGroup.Name.ToUpper = appName.ToUpper Then
                ActCui = MyMenuGroup
                Exit For
            End If
        Next

        If Not ActCui Is Nothing Then ActCui.Unload()

        ' Build the path to the new CUI file

        cuiPath = My.Application.Info.DirectoryPath & "\"
        ' Major version 17 loads a ".cui" file and every other version a ".cuix", so on major 18
        ' the file is DirectoryPath\ProductName.cuix.
        cuiExt = IIf(Autodesk.AutoCAD.ApplicationServices.Core.Application.Version.Major = 17, ".cui", ".cuix")

        ' Now load the CUI file and get our menu listed
        Dim CurMnu As Object
        ' Uses late-bound COM objects, so Load and Menus are resolved at run time.
        ActCui = Application.AcadApplication.MenuGroups.Load(cuiPath & appName & cuiExt)

        ' and if necessary, insert it in the menu bar

        For Each CurMnu In ActCui.Menus
            ' Each menu of the group is inserted at menu bar index 99.
            CurMnu.InsertInMenuBar(99)
        Next

    End Sub

    <CommandMethod("WD2CADCN")> _
Public Shared Sub WD2CADCN()
        If VersionSupported() Then
            Application.ShowModalDialog(New PriCreateNew())
        End If
    End Sub

    <CommandMethod("WD2CADDE")> _
Public Shared Sub WD2CADDE()
        If VersionSupported() Then
            Application.ShowModalDialog(New AppDefaults())
        End If
    End Sub

    <CommandMethod("WD2CADEP")> _
Public Shared Sub WD2CADEP()
        If VersionSupported() Then
            ' Only BlockReference entities may be picked, because the exact-class flag is True;
            ' any other pick shows the reject message.
            Dim BlkOpt As PromptEntityOptions = New PromptEntityOptions(vbCrLf & "DS> Select Object to Modify Properties:")
            BlkOpt.SetRejectMessage(vbCrLf & "Select only insert objects !!!")
            BlkOpt.AddAllowedClass(GetType(BlockReference), True)
            Dim BlkRes As PromptEntityResult = ActEdt.GetEntity(BlkOpt)
            If BlkRes.Status = PromptStatus.OK Then
                ' The list is cleared first so that the properties dialog sees only the one
                ' selected object.
                AppPrcLst.Clear()
                AppPrcLst.Add(BlkRes.ObjectId)
                Application.ShowModalDialog(New PriProperties())
                ' UpdateCollection runs only if the list still holds entries after the dialog
                ' closes.
                If AppPrcLst.Count > 0 Then UpdateCollection()
            End If
        End If
    End Sub

    <CommandMethod("WD2CADLE")> _
Public Shared Sub WD2CADLE()
        If VersionSupported() Then
            LaunchAppDoc()
        End If
    End Sub

    <CommandMethod("WD2CADMG")> _
    Public Shared Sub WD2CADMG()
        If VersionSupported() Then
            Application.ShowModalDialog(New PriManager())
        End If
    End Sub

    <CommandMethod("WD2CADSM")> _
    Public Shared Sub WD2CADSM()
        If VersionSupported() Then
            Application.ShowModalDialog(New PriStyleMan())
        End If
    End Sub

    <CommandMethod("WD2CADUD")> _
Public Shared Sub WD2CADUD()
        If VersionSupported() Then
            Application.ShowModalDialog(New PriDwgUpdate())
        End If
    End Sub

    <CommandMethod("WD2CADUS")> _
Public Shared Sub WD2CADUS()
        If VersionSupported() Then
            UpdateDrawing(False)
        End If
    End Sub

    <CommandMethod("WD2CADHLP")> _
Public Shared Sub WD2CADHLP()
        If VersionSupported() Then

            Dim Pth1 As String = My.Application.Info.DirectoryPath
            ' Keeps the path up to and including its last backslash, which is the parent folder:
            ' "C:\Tools\App\Bin" has its last "\" at position 13, giving "C:\Tools\App\".
            Dim TopDir As String = Pth1.Substring(0, InStrRev(Pth1, "\"))
            Dim Pth2 As String = TopDir & "Help\" & My.Application.Info.ProductName & ".htm"
            ' The .htm file is opened through the shell, so it shows in whatever program is
            ' associated with that extension.
            System.Diagnostics.Process.Start(Pth2)

        End If
    End Sub

    <CommandMethod("WD2CADVER")> _
Public Shared Sub WD2CADVER()
        If VersionSupported() Then
            Application.ShowModalDialog(New AppAbout())
        End If
    End Sub

    <CommandMethod("WD2CADTAE")> _
Public Shared Sub WD2CADTAE()
        If VersionSupported() Then
            AnnoExportSub()
        End If
    End Sub

    <CommandMethod("WD2CADTBE")> _
Public Shared Sub WD2CADTBE()
        If VersionSupported() Then
            AttrExportSub()
        End If
    End Sub

    <CommandMethod("WD2CADTED")> _
Public Shared Sub WD2CADTED()
        If VersionSupported() Then
            Application.ShowModalDialog(New SecWmfExport())
        End If
    End Sub

    <CommandMethod("WD2CADTPE")> _
Public Shared Sub WD2CADTPE()
        If VersionSupported() Then
            PointExportSub()
        End If
    End Sub

    <CommandMethod("WD2CADTRP")> _
Public Shared Sub WD2CADTRP()
        If VersionSupported() Then
            LayerExportSub()
        End If
    End Sub

    <CommandMethod("WD2CADTTE")> _
Public Shared Sub WD2CADTTE()
        If VersionSupported() Then
            TableExportSub()
        End If
    End Sub

End Class
