' Runs when AutoCAD loads the extension. It registers the assembly for autoloading under the
' current user's product key, or corrects the stored loader path if the assembly has moved. It
' then loads the product's menu group if it is not already present and prints a load banner. When
' the UpdOpn setting is on, it runs an update check on the active drawing now and on every
' document created afterwards.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Microsoft.Win32
Public Class AppStartup
    Implements IExtensionApplication

    Sub Initialize() Implements IExtensionApplication.Initialize

        Dim ProductName As String = My.Application.Info.ProductName
        Dim ProductDescription As String = My.Application.Info.Description
        Dim DirPath As String = My.Application.Info.DirectoryPath & "\"
        Dim AssName As String = DirPath & My.Application.Info.AssemblyName & ".dll"

        'REGISTRY RECORD FOR AUTOLOADING
        Dim AppKey As String = SupExtEditor.ProductKeyFull(SupExtEditor.ActEdt) & "\Applications\" & ProductName
        ' A missing Description value is taken to mean the product has never been registered, so
        ' the full set of values is written. Otherwise only the loader path is checked.
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\" & AppKey, "Description", Nothing) = Nothing Then
            Dim RKey As RegistryKey = Nothing
            'Create the records
            RKey = Registry.CurrentUser.CreateSubKey(AppKey)
            RKey.SetValue("DESCRIPTION", ProductDescription, RegistryValueKind.String)
            RKey.SetValue("LOADER", AssName, RegistryValueKind.String)
            ' In AutoCAD's demand-loading scheme, LOADCTRLS 2 loads the assembly at startup and
            ' MANAGED 1 marks it as a .NET assembly.
            RKey.SetValue("LOADCTRLS", 2, RegistryValueKind.DWord)
            RKey.SetValue("MANAGED", 1, RegistryValueKind.DWord)
            RKey.Close()
            Dim RecordAdd As String = vbCr & "*** " & ProductName & " Registered for Autoloading ***" & vbCrLf
            Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(RecordAdd)
        Else
            'Update the Loader if needed
            Dim RKey As Microsoft.Win32.RegistryKey = Registry.CurrentUser.OpenSubKey(AppKey, True)
            'check loader path
            If RKey.GetValue("LOADER").ToString.ToUpper <> AssName.ToUpper Then
                ' The path is compared without regard to case, so it is rewritten only when the
                ' assembly really sits in a different location.
                RKey.SetValue("LOADER", AssName, RegistryValueKind.String)
                Dim RecordUpdate As String = vbCr & "*** " & ProductName & " Autoloading Registration Updated ***" & vbCrLf
                Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(RecordUpdate)
            End If
            RKey.Close()
        End If

        'MENU LOADING
        Dim MenuName As String = My.Application.Info.ProductName
        Dim MenuLoaded As Boolean = False
        ' Major version 17 gets the older .cui extension. Every other version gets .cuix.
        Dim MenuEXT As String = IIf(Autodesk.AutoCAD.ApplicationServices.Core.Application.Version.Major = 17, ".cui", ".cuix")
        'check if menu group is loaded
        Dim MyMenuGroup As Object
        For Each MyMenuGroup In Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication.MenuGroups
            ' The menu group is matched to the product name without regard to case. If no group
            ' matches, the menu file is loaded from the assembly's folder.
            If MyMenuGroup.Name.ToUpper = ProductName.ToUpper Then
                MenuLoaded = True
                Exit For
            End If
        Next
        'LOAD MENU
        If Not MenuLoaded Then Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication.MenuGroups.Load(DirPath & MenuName & MenuEXT)

        'REPORT
        Dim IntBit = System.Runtime.InteropServices.Marshal.SizeOf(GetType(IntPtr)) * 8
        ' IntBit is the pointer size in bytes times 8, so a 64-bit process reports 8 × 8 = 64.
        SupExtEditor.EchoString(SupExtEditor.ActEdt, vbCrLf & "DS> AlreMex " & ProductName & " " & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & " (" & IntBit.ToString & "bit) Loaded", True)

        'ENABLE DRAWING UPDATE CHECKS
        Dim UpdOpn As Boolean = SupExtRegistry.RegGetValue("WD2CAD", "Defaults", "UpdOpn", True)
        If UpdOpn Then
            ' The handler is attached only if UpdOpn is on at load time. If the setting is
            ' switched on later, no handler exists until the next load.
            AddHandler Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.DocumentCreated, AddressOf DocCreated
            CheckUpdate()
        End If

    End Sub

    Public Sub DocCreated(sender As Object, e As Autodesk.AutoCAD.ApplicationServices.DocumentCollectionEventArgs)
        CheckUpdate()
    End Sub

    Sub Terminate() Implements IExtensionApplication.Terminate
    End Sub

    Private Sub CheckUpdate()
        ' Documents without a database are skipped.
        If Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database IsNot Nothing Then
            ' The setting is read again on every call, so switching it off in the defaults dialog
            ' stops updates without reloading.
            Dim UpdOpn As Boolean = SupExtRegistry.RegGetValue("WD2CAD", "Defaults", "UpdOpn", True)
            If UpdOpn Then PriSupport.UpdateDrawing(True)
        End If
    End Sub

End Class
