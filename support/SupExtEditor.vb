' The active drawing's editor, its command line, status bar and progress meter, and the host
' around it: main window, theme, help pages, product and drawing versions.
#If ACAD Then
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports CadApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports CadCor = Autodesk.AutoCAD.ApplicationServices.Core.Application
#ElseIf ICAD Then
Imports IntelliCAD.EditorInput
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime
Imports CadApp = IntelliCAD.ApplicationServices.Application
Imports CadCor = IntelliCAD.ApplicationServices.Core.Application
#Else
Imports Bricscad.EditorInput
Imports Bricscad.Runtime
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Runtime
Imports CadApp = Bricscad.ApplicationServices.Application
Imports CadCor = Bricscad.ApplicationServices.Application
#End If
Imports System.Runtime.CompilerServices

Public Module SupExtEditor

    Public Enum ProductEnum
        AutoCAD
        BricsCAD
        IntelliCAD
    End Enum

    Private PrgMtr As ProgressMeter = Nothing
    Private CmdHlp As String = ""
    Private HidLoc As Point

    Public Function ActEdt() As Editor
        Return CadCor.DocumentManager.MdiActiveDocument.Editor
    End Function

    ''' <summary>
    ''' Writes Msg on a line of its own. Flag False marks an interim line ("Processing ..."), which
    ''' is shown at once, before the long work that follows it.
    ''' </summary>
    <Extension>
    Public Sub EchoString(ByVal Edt As Editor, ByVal Msg As String, ByVal Flag As Boolean)
        Edt.WriteMessage(vbLf & Msg)
        If Not Flag Then SupGenSystem.DoEvents()
    End Sub

    ''' <summary>The status line (MODEMACRO); "" clears it.</summary>
    <Extension>
    Public Sub SetStatus(ByVal Edt As Editor, ByVal Msg As String)
        CadCor.SetSystemVariable("MODEMACRO", Msg)
    End Sub

    <Extension>
    Public Sub ProgressInit(ByVal Edt As Editor, ByVal Label As String, ByVal Total As Integer)
        ProgressStop(Edt)
        PrgMtr = New ProgressMeter
        PrgMtr.Start(Label)
        PrgMtr.SetLimit(Total)
    End Sub

    <Extension>
    Public Sub ProgressBump(ByVal Edt As Editor)
        If PrgMtr IsNot Nothing Then PrgMtr.MeterProgress()
    End Sub

    <Extension>
    Public Sub ProgressStop(ByVal Edt As Editor)
        If PrgMtr IsNot Nothing Then
            PrgMtr.Stop()
            PrgMtr.Dispose()
            PrgMtr = Nothing
        End If
    End Sub

    ''' <summary>The active drawing's folder (DWGPREFIX), ending in a separator.</summary>
    <Extension>
    Public Function Prefix(ByVal Edt As Editor) As String
        Return CStr(CadCor.GetSystemVariable("DWGPREFIX"))
    End Function

    ''' <summary>The active drawing's full name: its folder and file name.</summary>
    <Extension>
    Public Function FullName(ByVal Edt As Editor) As String
        Return Prefix(Edt) & CStr(CadCor.GetSystemVariable("DWGNAME"))
    End Function

    ''' <summary>True once the drawing has been saved under a name of its own (DWGTITLED).</summary>
    <Extension>
    Public Function Titled(ByVal Edt As Editor) As Boolean
        Return CInt(CadCor.GetSystemVariable("DWGTITLED")) <> 0
    End Function

    ''' <summary>The folder that pictures taken from Word are saved in: the drawing's own.</summary>
    <Extension>
    Public Function DwgPath(ByVal Edt As Editor) As String
        Return Prefix(Edt)
    End Function

    ''' <summary>The host main window's caption, for AppActivate.</summary>
    <Extension>
    Public Function Caption(ByVal Edt As Editor) As String
        Return CadApp.MainWindow.Text
    End Function

    <Extension>
    Public Function WindowsRect(ByVal Edt As Editor) As Rectangle
        Return CadApp.MainWindow.Bounds
    End Function

    ''' <summary>True when the host shows its dark colour theme (COLORTHEME 0).</summary>
    <Extension>
    Public Function DarkTheme(ByVal Edt As Editor) As Boolean
        Return CInt(CadCor.GetSystemVariable("COLORTHEME")) = 0
    End Function

    ''' <summary>The help topic of the running command, opened by ShowHelp with no topic.</summary>
    <Extension>
    Public Sub SetCommandHelp(ByVal Edt As Editor, ByVal Topic As String)
        CmdHlp = Topic
    End Sub

    ''' <summary>
    ''' Opens the help page of a topic ("Manager" is Help\Manager.htm) in the browser, and names it on
    ''' the command line. The Help folder is the one WD2CADHLP opens: in the parent of the plug-in's folder
    ''' (its path up to the last "\"); in a path with no "\", as on Linux, Help where the host started.
    ''' </summary>
    <Extension>
    Public Sub ShowHelp(ByVal Edt As Editor, ByVal Topic As String)
        If Topic = "" Then Topic = CmdHlp
        If Topic = "" Then Exit Sub
        If IO.Path.GetExtension(Topic) = "" Then Topic &= ".htm"
        Dim AppDir As String = My.Application.Info.DirectoryPath
        Dim HlpFil As String = AppDir.Substring(0, InStrRev(AppDir, "\")) & "Help\" & Topic
        EchoString(Edt, "DS> Help: " & HlpFil, True)
        ShellOpen(Edt, HlpFil)
    End Sub

    ''' <summary>Opens a file with the program the system gives its type, or says why not.</summary>
    Friend Sub ShellOpen(ByVal Edt As Editor, ByVal FilNam As String)
        Try
            Process.Start(New ProcessStartInfo(FilNam) With {.UseShellExecute = True})
        Catch eX As System.Exception
            EchoString(Edt, "DS> Cannot open [" & FilNam & "] here: " & eX.Message, True)
        End Try
    End Sub

    ''' <summary>The host's support folders, ";"-separated.</summary>
    <Extension>
    Public Function SupportPath(ByVal Edt As Editor) As String
        Return CStr(CadApp.Preferences.Files.SupportPath)
    End Function

    ''' <summary>The running product's registry key below HKEY_CURRENT_USER.</summary>
    <Extension>
    Public Function ProductKeyFull(ByVal Edt As Editor) As String
        Return HostApplicationServices.Current.UserRegistryProductRootKey
    End Function

    <Extension>
    Public Function ProductType(ByVal Edt As Editor) As ProductEnum
#If ACAD Then
        Return ProductEnum.AutoCAD
#ElseIf ICAD Then
        Return ProductEnum.IntelliCAD
#Else
        Return ProductEnum.BricsCAD
#End If
    End Function

    ''' <summary>The ProgId that starts a second instance of the host through COM.</summary>
    <Extension>
    Public Function ComAppString(ByVal Edt As Editor) As String
#If ACAD Then
        Return "AutoCAD.Application"
#ElseIf ICAD Then
        Return "ICAD.Application"
#Else
        Return "BricscadApp.AcadApplication"
#End If
    End Function

    ''' <summary>
    ''' The version of a drawing file from the tag its first bytes hold ("AC1032" gives 1032). A
    ''' file without such a tag gives Integer.MaxValue, beyond anything the host reads.
    ''' </summary>
    Public Function DwgVersInt(ByVal DwgFile As String) As Integer
        Dim TagByt(5) As Byte
        Using DwgStm As New IO.FileStream(DwgFile, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
            If DwgStm.Read(TagByt, 0, 6) < 6 Then Return Integer.MaxValue
        End Using
        Dim VerTag As String = System.Text.Encoding.ASCII.GetString(TagByt)
        Dim VerNum As Integer
        If VerTag.StartsWith("AC") AndAlso Integer.TryParse(VerTag.Substring(2), VerNum) Then Return VerNum
        Return Integer.MaxValue
    End Function

    ''' <summary>The newest drawing version the host reads (AC1032).</summary>
    Public Function DwgVersMax() As Integer
        Return 1032
    End Function

    ''' <summary>
    ''' Takes the dialog out of sight and out of reach while the user picks in the drawing. A
    ''' modal dialog ends its ShowDialog when hidden, so it is moved off the screen instead.
    ''' </summary>
    <Extension>
    Public Sub FormHide(ByVal Edt As Editor, ByVal Frm As Form, ByVal Flag As Boolean)
        HidLoc = Frm.Location
        Frm.Enabled = False
        Frm.Location = New Point(-32000, -32000)
    End Sub

    ''' <summary>Brings back the dialog that FormHide took away.</summary>
    <Extension>
    Public Sub FormShow(ByVal Edt As Editor, ByVal Frm As Form, ByVal Flag As Boolean)
        Frm.Location = HidLoc
        Frm.Enabled = True
        Frm.Activate()
    End Sub

    ''' <summary>Zooms to the box MinPnt-MaxPnt widened on each side by Margin of its size.</summary>
    <Extension>
    Public Sub ZoomWindow(ByVal Edt As Editor, ByVal MinPnt As Point3d, ByVal MaxPnt As Point3d, ByVal Margin As Double)
        Dim MrgHor As Double = (MaxPnt.X - MinPnt.X) * Margin
        Dim MrgVer As Double = (MaxPnt.Y - MinPnt.Y) * Margin
        Dim LowLft() As Double = {MinPnt.X - MrgHor, MinPnt.Y - MrgVer, 0.0}
        Dim UppRgt() As Double = {MaxPnt.X + MrgHor, MaxPnt.Y + MrgVer, 0.0}
        CadApp.AcadApplication.ZoomWindow(LowLft, UppRgt)
    End Sub

End Module
