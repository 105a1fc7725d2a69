' Runs when the host loads the extension and does its setup in a fixed order. It makes sure a
' per-user registry key points the host's autoloader at this DLL, and rewrites the LOADER path if
' the DLL has moved. It refreshes and loads the partial menu kept beside the DLL, then prints a
' load banner. If the WD2CAD UpdOpn default is on, it checks the drawing that is already open and
' every drawing created later through UpdateDrawing(True).
Imports Microsoft.Win32

Public Class AppStartup
    Implements Teigha.Runtime.IExtensionApplication

    Public Sub Initialize() Implements Teigha.Runtime.IExtensionApplication.Initialize
        Dim AppNam As String = My.Application.Info.ProductName
        Dim AppDes As String = My.Application.Info.Description
        Dim AppDir As String = My.Application.Info.DirectoryPath & "\"
        Dim AppDll As String = AppDir & My.Application.Info.AssemblyName & ".dll"

        ' Registry Management ...
        Dim RegTop As String = ProductKeyFull(ActEdt()) & "\Applications\" & AppNam
        ' A missing Description value is treated as a first run for this user, so the whole key is
        ' created; otherwise only the stored loader path is checked.
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\" & RegTop, "Description", Nothing) = Nothing Then
            Dim appKey As Microsoft.Win32.RegistryKey = Registry.CurrentUser.CreateSubKey(RegTop)
            appKey.SetValue("DESCRIPTION", AppDes, Microsoft.Win32.RegistryValueKind.String)
            appKey.SetValue("LOADER", AppDll, Microsoft.Win32.RegistryValueKind.String)
            ' LOADER holds the install folder plus the assembly name plus ".dll"; LOADCTRLS and
            ' MANAGED are written as DWORD values.
            appKey.SetValue("LOADCTRLS", 2, Microsoft.Win32.RegistryValueKind.DWord)
            appKey.SetValue("MANAGED", 1, Microsoft.Win32.RegistryValueKind.DWord)
            appKey.Close()
            Dim msgStr As String = vbCr & "*** " & AppNam & " Registered for Autoloading ***" & vbCrLf
            IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(msgStr)
        Else
            Dim appKey As Microsoft.Win32.RegistryKey = Registry.CurrentUser.OpenSubKey(RegTop, True)
            ' The comparison ignores letter case, so only a real change of DLL location rewrites
            ' LOADER and prints the notice.
            If appKey.GetValue("LOADER").ToString().ToUpper() <> AppDll.ToUpper() Then
                appKey.SetValue("LOADER", AppDll, Microsoft.Win32.RegistryValueKind.String)
                Dim msgStr As String = vbCr & "*** " & AppNam & " Autoloading Registration Updated ***" & vbCrLf
                IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(msgStr)
            End If
            appKey.Close()
        End If

        Dim DefNam As String = My.Application.Info.ProductName
        ' Selects the menu file type from the host version, e.g. 8.5 gives ".cui" and 9.0 or above
        ' gives ".cuix".
        Dim DefExt As String = IIf(VersionNum(ActEdt()) >= 9.0, ".cuix", ".cui")
        Dim AppCui As String = My.Application.Info.DirectoryPath & "\" & DefNam & DefExt
        Dim UseCui As String = CStr(IntelliCAD.ApplicationServices.Core.Application.GetSystemVariable("ROAMABLEROOTPREFIX")) & "\" & DefNam & DefExt
        If IO.File.Exists(AppCui) AndAlso IO.File.Exists(UseCui) Then
            Dim AppFil As DateTime = IO.File.GetLastWriteTime(AppCui)
            Dim UseFil As DateTime = IO.File.GetLastWriteTime(UseCui)
            Dim UseDif As System.TimeSpan = AppFil.Subtract(UseFil)
            ' Any difference in write time counts, e.g. a half-hour gap gives 0.5 > 0.0, so the
            ' roaming copy is dropped and the copy beside the DLL is loaded in its place.
            If Math.Abs(UseDif.TotalHours) > 0.0 Then
                ' The menu is unloaded before its file is deleted, so the IsPartialMenuLoaded test
                ' below finds it absent and loads the application-folder copy.
                IntelliCAD.ApplicationServices.Application.UnloadPartialMenu(DefNam)
                IO.File.Delete(UseCui)
            End If
        End If

        If Not IntelliCAD.ApplicationServices.Core.Application.IsPartialMenuLoaded(DefNam) Then IntelliCAD.ApplicationServices.Application.LoadPartialMenu(AppDir & DefNam & DefExt)

        ' IntPtr is 4 or 8 bytes, giving "32bit" or "64bit" in the banner.
        Dim ptrSize As Integer = Runtime.InteropServices.Marshal.SizeOf(GetType(IntPtr)) * 8
        EchoString(ActEdt(), vbCrLf & "DS> AlreMex " & AppNam & " " & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & " (" & ptrSize.ToString & "bit) Loaded", True)

        ' One Time Processing ...
        If CBool(RegGetValue("WD2CAD", "Defaults", "UpdOpn", True)) Then
            ' The handler is attached only if the flag is on at load time; CheckUpdate reads the
            ' flag again on each call, so turning it off later stops updates without detaching the
            ' handler.
            AddHandler IntelliCAD.ApplicationServices.Core.Application.DocumentManager.DocumentCreated, AddressOf DocCreated
            ' The drawing already open at load time was created before the handler existed, so it
            ' is checked directly.
            CheckUpdate()
        End If
    End Sub
    Public Sub DocCreated(ByVal sender As Object, ByVal e As IntelliCAD.ApplicationServices.DocumentCollectionEventArgs)
        CheckUpdate()
    End Sub
    Public Sub Terminate() Implements Teigha.Runtime.IExtensionApplication.Terminate

    End Sub

    ''' <summary>
    ''' Scans the whole active drawing for linked tables, but only when it has a database and the
    ''' UpdOpn flag (default True) is still set.
    ''' </summary>
    Private Sub CheckUpdate()
        ' Check For Updates to Input Files ...
        If IntelliCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database IsNot Nothing Then
            If CBool(RegGetValue("WD2CAD", "Defaults", "UpdOpn", True)) Then
                UpdateDrawing(True)
            End If
        End If
    End Sub
End Class
