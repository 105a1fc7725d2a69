Imports System.IO
Imports Xunit

''' <summary>Part 002 in the IntelliCAD stand-in: load, menu, about box, defaults, help and the style manager.</summary>
Public Class Part002SetupTests

    ''' <summary>Installs a copy of part 002's plug-in folder (menu, Data, Help) in a folder of the session; "" is the session's own folder, where the host starts.</summary>
    Private Shared Function Install(ses As HostSession, Optional folder As String = "") As String
        ' bin is the folder of the plug-in DLL; with folder "", PathOf gives the session folder
        ' itself.
        Dim bin = Path.GetDirectoryName(HostSession.Plugin("002")), dest = ses.PathOf(folder)
        For Each f In Directory.GetFiles(bin, "*", SearchOption.AllDirectories)
            ' Substring(bin.Length + 1) keeps the path below bin without its leading separator, so
            ' Data and Help are rebuilt under dest.
            Dim target = Path.Combine(dest, f.Substring(bin.Length + 1))
            Directory.CreateDirectory(Path.GetDirectoryName(target))
            ' File.Copy without overwrite throws when the target exists, so a folder can take one
            ' install per session.
            File.Copy(f, target)
        Next
        ' The returned DLL path is what ses.Run loads.
        Return Path.Combine(dest, "WD2CAD.dll")
    End Function

    ''' <summary>A drawing with layers Notes and Text-Links, text styles Arial and Romans, and one link to note.rtf made at linked.</summary>
    Private Shared Function Drawing(ses As HostSession, name As String, linked As Date) As String
        Dim dwg = ses.PathOf(name)
        ' Layers and text styles here feed the lists the style manager shows; the link's stamp
        ' uses the same format as the file dates it is compared with.
        File.WriteAllLines(dwg, {"AC1032",
            "LAYER" & vbTab & "handle=20" & vbTab & "name=Notes",
            "LAYER" & vbTab & "handle=21" & vbTab & "name=Text-Links",
            "STYLE" & vbTab & "handle=30" & vbTab & "name=Arial" & vbTab & "font=arial.ttf",
            "STYLE" & vbTab & "handle=31" & vbTab & "name=Romans" & vbTab & "font=romans.shx",
            "BLOCK" & vbTab & "handle=60" & vbTab & "name=WD2CAD_1",
            "MTEXT" & vbTab & "handle=61" & vbTab & "owner=60" & vbTab & "location=0,0,0" & vbTab & "height=2.5" & vbTab & "contents=Linked",
            "INSERT" & vbTab & "handle=70" & vbTab & "layer=Text-Links" & vbTab & "block=WD2CAD_1" & vbTab & "position=10,10,0" & vbTab &
                "x1001=DSTP_WD2CAD" & vbTab & "x1000=2.0" & vbTab & "x1000=" & ses.PathOf("note.rtf") & vbTab & "x1000=WD2CAD_1" & vbTab &
                "x1000=" & linked.ToString("yyyy-MM-dd HH:mm:ss") & vbTab & "x1000=!Defaults" & vbTab & "x1000=1.000000"})
        Return dwg
    End Function

    ''' <summary>note.rtf, last written at the returned time.</summary>
    Private Shared Function Note(ses As HostSession) As Date
        Dim written = Date.Now.AddHours(-1)
        ' The time is cut to whole seconds, so a stamp written to the second can equal it; a time
        ' of x.7 seconds becomes x.
        written = written.AddTicks(-(written.Ticks Mod TimeSpan.TicksPerSecond))
        File.WriteAllText(ses.PathOf("note.rtf"), "{\rtf1 Linked\par}")
        File.SetLastWriteTime(ses.PathOf("note.rtf"), written)
        Return written
    End Function

    ''' <summary>A value of the autoloading entry, as Mono keeps it in the session's registry.</summary>
    Private Shared Function Autoload(ses As HostSession, name As String) As String
        Dim values = ses.PathOf(".mono/registry/CurrentUser/software/intellicad/intellicad/10.1/en-us/applications/wd2cad/values.xml")
        ' Single throws if the value is missing or repeated.
        Return XDocument.Load(values).Root.Elements("value").Single(Function(v) CStr(v.Attribute("name")) = name).Value
    End Function

    Private Shared Function Count(text As String, part As String) As Integer
        ' n non-overlapping occurrences split the text into n + 1 pieces.
        Return text.Split({part}, StringSplitOptions.None).Length - 1
    End Function

    ''' <summary>
    ''' On load the plug-in registers itself, loads its menu, deletes the stale roamable copy and
    ''' checks each opened drawing's links.
    ''' </summary>
    <Fact>
    Public Sub LoadRegistersLoadsTheMenuAndChecksEachDrawingOpened()
        ' The stamp is an hour after the file's date, so both drawings count as unchanged.
        Dim ses As New HostSession(), plugin = Install(ses), linked = Note(ses).AddHours(1)
        Dim roaming = ses.PathOf("tmp/icad-roaming/WD2CAD.cuix")
        Directory.CreateDirectory(Path.GetDirectoryName(roaming))
        File.WriteAllText(roaming, "<MenuGroup Name=""WD2CAD"" />")
        ' The roamable copy is nine days old, older than the shipped menu.
        File.SetLastWriteTime(roaming, Date.Now.AddDays(-9))
        Dim out = ses.Run("icad", plugin, Drawing(ses, "a.dwg", linked), "OPEN " & Drawing(ses, "b.dwg", linked), "QUIT")
        Assert.Contains("*** WD2CAD Registered for Autoloading ***", out)
        Assert.Contains("Menu group WD2CAD loaded from " & ses.Folder & "\WD2CAD.cuix", out)
        Assert.False(File.Exists(roaming), "the stale roamable menu is deleted")
        Assert.Contains("DS> AlreMex WD2CAD 3.2 (64bit) Loaded", out)
        ' Two skips show the check ran for the drawing given at start and for the one opened
        ' later.
        Assert.Equal(2, Count(out, "DS> Link [WD2CAD_1] Appears Unchanged, Skipped."))
        Assert.Equal("Word to CAD links", Autoload(ses, "DESCRIPTION"))
        Assert.Equal(ses.Folder & "\WD2CAD.dll", Autoload(ses, "LOADER"))
        Assert.Equal("2", Autoload(ses, "LOADCTRLS"))
        Assert.Equal("1", Autoload(ses, "MANAGED"))
    End Sub

    ''' <summary>
    ''' Loading from a new folder updates the registered loader once, and a further load says
    ''' nothing about it.
    ''' </summary>
    <Fact>
    Public Sub LoadFromAnotherFolderRepointsTheLoader()
        Dim ses As New HostSession(), first = Install(ses, "first"), moved = Install(ses, "moved")
        Assert.Contains("Registered for Autoloading", ses.Run("icad", first, Nothing, "QUIT"))
        Dim out = ses.Run("icad", moved, Nothing, "QUIT")
        Assert.Contains("*** WD2CAD Autoloading Registration Updated ***", out)
        Assert.DoesNotContain("Registered for Autoloading", out)
        Assert.Equal(Path.GetDirectoryName(moved) & "\WD2CAD.dll", Autoload(ses, "LOADER"))
        ' The third run loads from the folder already registered, so nothing about autoloading is
        ' printed.
        Assert.DoesNotContain("Autoloading", ses.Run("icad", moved, Nothing, "QUIT"))
    End Sub

    <Fact>
    Public Sub WdcuiReplacesAStaleRoamableMenuWithTheShippedOne()
        Dim ses As New HostSession(), roaming = ses.PathOf("tmp/icad-roaming/WD2CAD.cuix")
        Directory.CreateDirectory(Path.GetDirectoryName(roaming))
        ' The stale copy comes after start-up: the drawing saved under the menu's name.
        Dim out = ses.Run("icad", Install(ses), Nothing, "SAVE " & roaming, "WDCUI", "QUIT")
        ' Only the output from the save onward is searched, so the reload found comes from WDCUI
        ' and not from start-up.
        Dim wdcui = out.Substring(out.IndexOf("Saved " & roaming))
        Assert.Contains("Menu group WD2CAD unloaded." & vbLf & "Menu group WD2CAD loaded from " & ses.Folder & "\WD2CAD.cuix", wdcui)
        Assert.Contains("Style Manager... (WD2CADSM)", wdcui)
        Assert.False(File.Exists(roaming), "the stale roamable menu is deleted")
    End Sub

    <Fact>
    Public Sub AboutBoxDescribesThePlugin()
        Dim ses As New HostSession(), plugin = Install(ses)
        Dim out = ses.Run("icad", plugin, Nothing, "WD2CADVER", "DIALOG", "CLICK Accept", "QUIT")
        Assert.Contains("Dialog: About WD2CAD (AppAbout)", out)
        Assert.Contains("PrdNam Label ""WD2CAD""", out)
        Assert.Contains("AsmNam Label ""WD2CAD.dll""", out)
        Assert.Contains("PrdVer Label ""Version 3.2.0.0""", out)
        Assert.Contains("ComNam Label ""WD2CAD""", out)
        ' CStr formats the file date the way the dialog label shows it.
        Assert.Contains("FilDat Label """ & CStr(File.GetLastWriteTime(plugin)) & """", out)
    End Sub

    ''' <summary>
    ''' Defaults set in one run apply in later runs: DelTim in the check on open, then UpdOpn 0
    ''' turning that check off.
    ''' </summary>
    <Fact>
    Public Sub DefaultsAreKeptForTheNextLoadAndUpdateCheck()
        Dim ses As New HostSession(), plugin = Install(ses)
        ses.Run("icad", plugin, Nothing, "WD2CADDE", "SET AleDia 1", "SET DelTim 5", "SET TogApp 1", "CLICK Accept", "QUIT")
        ' The Word file is 3 minutes newer than its link: within the 5 minutes' delay.
        Dim dwg = Drawing(ses, "a.dwg", Note(ses).AddMinutes(-3))
        Dim out = ses.Run("icad", plugin, dwg, "WD2CADDE", "DIALOG", "SET UpdOpn 0", "CLICK Accept", "QUIT")
        Assert.Contains("DS> Link [WD2CAD_1] Appears Unchanged, Skipped.", out)
        Assert.Contains("AleDia CheckBox ""Display Alerts As Dialogs"" checked=1", out)
        Assert.Contains("TogApp CheckBox ""Toggle Apps Before Processing"" checked=1", out)
        Assert.Contains("DelTim TextBox ""5""", out)
        ' UpdOpn 0 was saved in the run before, so opening the drawing checks no links.
        out = ses.Run("icad", plugin, dwg, "OPEN " & dwg, "QUIT")
        Assert.DoesNotContain("Appears Unchanged", out)
    End Sub

    <Fact>
    Public Sub HelpOpensTheMainPageAndEachDialogsTopic()
        Dim ses As New HostSession(), plugin = Install(ses), opened = ses.PathOf("opened.txt")
        ' The script appends its arguments to opened.txt, which records each page the help asks to
        ' open.
        File.WriteAllText(ses.PathOf("browser"), "#!/bin/sh" & vbLf & "echo ""$@"" >> '" & opened & "'" & vbLf)
        Process.Start("chmod", "+x """ & ses.PathOf("browser") & """").WaitForExit()
        ' The old BROWSER value is saved and restored in Finally, so later tests are unaffected
        ' even if the run fails.
        Dim browser = Environment.GetEnvironmentVariable("BROWSER")
        Environment.SetEnvironmentVariable("BROWSER", ses.PathOf("browser"))
        Try
            ses.Run("icad", plugin, Nothing, "WD2CADHLP", "WD2CADSM", "CLICK ShoHlp", "ESC", "WD2CADDE", "CLICK ShoHlp", "ESC", "QUIT")
        Finally
            Environment.SetEnvironmentVariable("BROWSER", browser)
        End Try
        ' Pages may be logged relative to the session folder, where the host runs, so each is
        ' resolved to a full path.
        Dim pages = File.ReadAllLines(opened).Select(Function(p) Path.GetFullPath(Path.Combine(ses.Folder, p))).ToArray()
        ' Each page opens while the host goes on, so they may be recorded in any order.
        Assert.Equal({"WD2CAD.htm", "defaults.htm", "styleman.htm"}, pages.Select(Function(p) Path.GetFileName(p)).OrderBy(Function(n) n, StringComparer.Ordinal))
        Assert.All(pages, Sub(p) Assert.Equal(ses.PathOf("Help"), Path.GetDirectoryName(p)))
        Assert.All(pages, Sub(p) Assert.True(File.Exists(p), p))
    End Sub

    ''' <summary>
    ''' A style is built from picks and typed values, saved under a new name, shown again in a
    ''' second run and then deleted.
    ''' </summary>
    <Fact>
    Public Sub StyleManagerPicksSavesReadsBackAndDeletes()
        Dim ses As New HostSession(), plugin = Install(ses), dwg = Drawing(ses, "a.dwg", Note(ses).AddHours(1))
        ' "3/8" is typed as a fraction; the layer is chosen in a list dialog and the font set by
        ' name before StySaveExt saves the style as Mine.
        Dim out = ses.Run("icad", plugin, dwg,
            "WD2CADSM", "SET OvrSiz 3/8", "CLICK PagPik", "120", "CLICK ImgPik", "0,0", "7.5,0", "SET WrpCol 1",
            "CLICK WrpHgtPik", "250", "CLICK WrpGapPik", "12", "CLICK LaySel", "DIALOG", "PICK ItmLst Text-Links", "CLICK OK",
            "SET OvrFnt Romans", "CLICK StySaveExt", "SET InpTxt Mine", "CLICK OK", "ESC", "QUIT")
        Dim lines = out.Split(ControlChars.Lf).Select(Function(l) l.Trim()).ToList()
        ' The layer list shows the drawing's layers in file order, then layer 0.
        Assert.Equal({"Notes", "Text-Links", "0"}, lines.Skip(lines.IndexOf("ItmLst ListBox") + 1).Take(3))
        Dim saved = File.ReadAllLines(ses.PathOf("Data/Mine.WSS"))
        ' 3/8 is saved as 0.375000 and the page width picked as 120 is saved with four decimals.
        Assert.Equal({"Version", "2.1", "OvrSiz", "0.375000", "PagWid", "120.0000"}, saved.Take(6))
        ' Read back through SettingsRead when the style is picked in the dialog of a next session.
        Dim shown = ses.Run("icad", plugin, dwg, "WD2CADSM", "PICK StyLst Mine", "DIALOG", "CLICK StyKillExt", "ESC", "QUIT")
        For Each c In {"OvrSiz TextBox ""0.375000""", "PagWid TextBox ""120.0000""", "ImgInd TextBox ""7.5000""", "WrpHgt TextBox ""250.0000""",
                       "WrpGap TextBox ""12.0000""", "InsLay TextBox ""Text-Links""", "OvrFnt ComboBox ""Romans""", "WrpCol CheckBox ""Enabled"" checked=1"}
            Assert.Contains(c, shown)
        Next
        lines = shown.Split(ControlChars.Lf).Select(Function(l) l.Trim()).ToList()
        ' After the selected font, the list shows the drawing's styles Arial and Romans, then
        ' Standard and an empty entry.
        Assert.Equal({"Arial", "Romans", "Standard", ""}, lines.Skip(lines.IndexOf("OvrFnt ComboBox ""Romans"" selected=1") + 1).Take(4))
        Assert.False(File.Exists(ses.PathOf("Data/Mine.WSS")), "the style is deleted")
        Assert.True(File.Exists(ses.PathOf("Data/!Defaults.WSS")))
    End Sub

    ''' <summary>
    ''' Bad page widths are asked again until a valid one comes, and the default style cannot be
    ''' deleted.
    ''' </summary>
    <Fact>
    Public Sub RefusedSizeIsAskedAgainAndTheDefaultStyleIsKept()
        Dim ses As New HostSession()
        ' The page width takes 0, then -5, then two points; the points (2,1) and (2,-2) lie 3
        ' apart, which gives the width shown.
        Dim out = ses.Run("icad", Install(ses), Nothing, "WD2CADSM", "CLICK PagPik", "0", "-5", "2,1", "2,-2", "DIALOG",
                          "CLICK StyKillExt", "DIALOG", "CLICK OK", "ESC", "QUIT")
        Assert.Contains("Requires a nonzero value.", out)
        Assert.Contains("Value must be positive.", out)
        ' Three prompts: one per refused value and one that takes the points.
        Assert.Equal(3, Count(out, "DS> Page Width:"))
        Assert.Contains("PagWid TextBox ""3.0000""", out)
        ' StyKillExt is refused while the default style is picked, so !Defaults.WSS remains.
        Assert.Contains("message: Cannot Delete Default Style", out)
        Assert.True(File.Exists(ses.PathOf("Data/!Defaults.WSS")))
    End Sub

End Class
