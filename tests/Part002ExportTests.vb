Imports System.IO
Imports Xunit

''' <summary>Part 002's exports to Word and its circle jig, run in the IntelliCAD stand-in as a user runs them.</summary>
Public Class Part002ExportTests

    ''' <summary>Writes a drawing of the given objects (fields split by "|") in the session's folder.</summary>
    Private Shared Function Drawing(ses As HostSession, ParamArray objects As String()) As String
        ' The host reads a drawing as text: a header line, then one object per line with
        ' tab-separated fields, written here with "|" for readability.
        Dim dwg = ses.PathOf("test.dwg")
        File.WriteAllLines(dwg, {"AC1032"}.Concat(objects.Select(Function(o) o.Replace("|", vbTab))))
        Return dwg
    End Function

    ''' <summary>A one-paragraph Word document for the running Word that jobs 3 to 6 attach to.</summary>
    Private Shared Function Document(ses As HostSession) As String
        ' The single paragraph Report ends the typed output of the jobs that export into this
        ' document, after the exported rows.
        Dim rtf = ses.PathOf("doc.rtf")
        File.WriteAllText(rtf, "{\rtf1\ansi{\fonttbl{\f0 Arial;}}\f0 Report\par}")
        Return rtf
    End Function

    ''' <summary>What the last WORD TYPE printed after its heading line.</summary>
    Private Shared Function Typed(out As String) As String
        ' Skips to the end of the line holding the last "Word: " heading, then takes everything up
        ' to the next Command: prompt, so only the document body remains.
        Dim body = out.Substring(out.IndexOf(vbLf, out.LastIndexOf(vbLf & "Word: ") + 1) + 1)
        Return body.Substring(0, body.IndexOf(vbLf & "Command:"))
    End Function

    ''' <summary>Runs the IntelliCAD stand-in with part 002's plug-in on the drawing and types the lines.</summary>
    Private Shared Function Icad(ses As HostSession, dwg As String, ParamArray lines As String()) As String
        Return ses.Run("icad", HostSession.Plugin("002"), dwg, lines)
    End Function

    ''' <summary>
    ''' Builds the expected body in the form Typed returns: rows joined by line feeds, cells by
    ''' tabs.
    ''' </summary>
    Private Shared Function Rows(ParamArray lines As String()) As String
        Return String.Join(vbLf, lines.Select(Function(l) l.Replace("|", vbTab)))
    End Function

    ''' <summary>
    ''' Block TAG defines the tags NUM, DESC and NOTE in that order; OTHER has only X and serves to
    ''' mix blocks.
    ''' </summary>
    Private Shared ReadOnly Attributed As String() = {
        "BLOCK|handle=10|name=TAG", "ATTDEF|handle=11|owner=10|height=1|tag=NUM", "ATTDEF|handle=12|owner=10|height=1|tag=DESC", "ATTDEF|handle=13|owner=10|height=1|tag=NOTE",
        "BLOCK|handle=20|name=OTHER", "ATTDEF|handle=21|owner=20|height=1|tag=X"}

    ''' <summary>
    ''' The insert takes the given handle and its attributes the next ones: Insert(30, "TAG", p, a,
    ''' b) gives attributes 31 and 32, each owned by 30.
    ''' </summary>
    Private Shared Function Insert(handle As Integer, block As String, position As String, ParamArray attributes As String()) As String()
        Return {"INSERT|handle=" & handle & "|block=" & block & "|position=" & position}.Concat(
            attributes.Select(Function(a, i) "ATTRIB|handle=" & (handle + i + 1) & "|owner=" & handle & "|height=1|" & a)).ToArray()
    End Function

    ''' <summary>
    ''' Walls sets every layer property the report shows, Doors sets only its state and leaves the
    ''' rest to defaults, and the lowercase axis tests the sort.
    ''' </summary>
    Private Shared ReadOnly Layered As String() = {
        "LTYPE|handle=90|name=DASHED",
        "LAYER|handle=91|name=Walls|color=1|linetype=DASHED|lineweight=35|alpha=127|plotstyle=Thick|plot=0|vpfrozen=1|description=Outer walls",
        "LAYER|handle=92|name=Doors|color=3|off=1|frozen=1|locked=1", "LAYER|handle=93|name=axis|color=5",
        "LINE|handle=94|layer=Walls|start=0,0,0|end=10,0,0"}

    <Fact>
    Public Sub TaeFreetextPutsTheTextGridInANewWordRowsTopDownAndColumnsLeftToRight()
        Dim ses As New HostSession()
        ' The texts sit in about three rows and three columns; the small offsets (10.4, -0.2, 19,
        ' 21) test the grouping tolerance, and the line is not text and is skipped.
        Dim dwg = Drawing(ses, "TEXT|handle=A1|position=21,0,0|height=2|text=C3", "MTEXT|handle=A2|location=10,12.3,0|height=2|contents=Qty",
                          "TEXT|handle=A3|position=0,10,0|height=2|text=Name", "TEXT|handle=A4|position=20,10.4,0|height=2|text=Price",
                          "TEXT|handle=A5|position=0,5,0|height=2|text=Bolt", "TEXT|handle=A6|position=19,5,0|height=2|text=1.50",
                          "TEXT|handle=A7|position=1,-0.2,0|height=2|text=Nut", "TEXT|handle=A8|position=11,0,0|height=2|text=8",
                          "LINE|handle=A9|start=0,0,0|end=9,9,0")
        ' The empty answer takes the offered Freetext; ALL picks every object.
        Dim out = Icad(ses, dwg, "WD2CADTAE", "", "ALL", "WORD TYPE", "QUIT")
        Assert.Contains("[Linework/Freetext] <Freetext>:", out)
        ' The middle row's middle column has no text and stays empty.
        Assert.Equal(Rows("Name|Qty|Price", "Bolt||1.50", "Nut|8|C3"), Typed(out))
    End Sub

    <Fact>
    Public Sub TaeLineworkReadsTheCellsAndIsOfferedNextTime()
        Dim ses As New HostSession()
        ' Three horizontal and three vertical lines make two rows and two columns; the text at
        ' 40,4 lies beyond the last column edge.
        Dim dwg = Drawing(ses, "LINE|handle=C1|start=0,0,0|end=30,0,0", "LINE|handle=C2|start=0,10,0|end=30,10,0",
                          "LINE|handle=C3|start=0,20,0|end=30,20,0", "LINE|handle=C4|start=0,0,0|end=0,20,0",
                          "LINE|handle=C5|start=15,0,0|end=15,20,0", "LINE|handle=C6|start=30,0,0|end=30,20,0",
                          "TEXT|handle=D1|position=2,14,0|height=2|text=Item", "MTEXT|handle=D2|location=17,7,0|height=2|contents=12",
                          "TEXT|handle=D3|position=2,4,0|height=2|text=Washer", "TEXT|handle=D4|position=40,4,0|height=2|text=outside")
        ' The second run shows the prompt only so its default can be checked, and ESC leaves it.
        Dim out = Icad(ses, dwg, "WD2CADTAE", "Linework", "ALL", "WORD TYPE", "WD2CADTAE", "ESC", "QUIT")
        ' Item falls in the top left cell, 12 bottom right and Washer bottom left; the top right
        ' cell stays empty and outside is dropped.
        Assert.Equal(Rows("Item|", "Washer|12"), Typed(out))
        ' The choice is kept between runs in the session's own registry, so Linework is now the
        ' default.
        Assert.Contains("[Linework/Freetext] <Linework>:", out)
    End Sub

    <Fact>
    Public Sub TbeInsertsOfOneBlockBecomeAWordTableOfTheirAttributesTopToBottomThenLeftToRight()
        Dim ses As New HostSession()
        ' Every insert holds DESC before NUM and none holds NOTE: the columns take the block's order of tags, a missing one stays empty.
        Dim ins = {"5,0", "0,10", "3,5", "1,5", "9,10.001"}.SelectMany(Function(p, i) Insert(30 + 3 * i, "TAG", p & ",0", "tag=DESC|text=d" & i, "tag=NUM|text=" & p))
        ' Insert i sits at its listed position and takes handle 30+3i, leaving room for its two
        ' attributes; NUM holds the position and DESC holds d followed by i.
        Dim out = Icad(ses, Drawing(ses, Attributed.Concat(ins).ToArray()), "WD2CADTBE", "ALL", "WORD TYPE", "QUIT")
        ' 9,10.001 lies only 0.001 above 0,10 yet comes first, so rows follow height with no
        ' tolerance; within y 5, 1,5 comes before 3,5 by x.
        Assert.Equal(Rows("NUM|DESC|NOTE", "9,10.001|d4|", "0,10|d1|", "1,5|d3|", "3,5|d2|", "5,0|d0|"), Typed(out))
    End Sub

    <Fact>
    Public Sub InsertsOfMixedBlocksExportNothing()
        Dim ses As New HostSession()
        ' One insert of TAG and one of OTHER.
        Dim dwg = Drawing(ses, Attributed.Concat(Insert(30, "TAG", "0,0,0", "tag=NUM|text=1", "tag=DESC|text=a")).
                                         Concat(Insert(40, "OTHER", "5,0,0", "tag=X|text=x")).ToArray())
        Dim out = Icad(ses, dwg, "WD2CADTBE", "30 40", "WORD TYPE", "QUIT")
        ' Both inserts are found, but Word was never started, so nothing went to it.
        Assert.Contains("2 found", out)
        Assert.Contains(vbLf & "Word is not running.", out)
    End Sub

    <Fact>
    Public Sub TedPlacesTheTextsAsAScaledAndRotatedMetafileInTheRunningWord()
        Dim ses As New HostSession()
        Dim dwg = Drawing(ses, "TEXT|handle=A1|position=0,0,0|height=2|text=Plan", "TEXT|handle=A2|position=0,5,0|height=2|text=Level 1")
        ' Three runs in the opened document: default scales; then vertical 2, horizontal 0.5 and
        ' 30 degrees; then a vertical scale box holding x, picking only A1.
        Dim out = Icad(ses, dwg, "WORD OPEN " & Document(ses), "WD2CADTED", "CLICK Accept", "A1 A2",
                          "WD2CADTED", "SET VerScl 2", "SET HorScl 0.5", "SET RotAng 30", "CLICK Accept", "A1 A2",
                          "WD2CADTED", "SET VerScl x", "CLICK Accept", "A1", "WORD TYPE", "QUIT")
        ' Each picture line gives width and height in points, the rotation and the alternative
        ' text as groups 1 to 4.
        Dim pics = Typed(out).Split({vbLf}, StringSplitOptions.None).Where(Function(l) l.StartsWith("Picture ")).
            Select(Function(l) Text.RegularExpressions.Regex.Match(l, ": ([\d.]+) x ([\d.]+) pt, rotation (\d+), inline at \d+, alternative text (.*)$")).ToArray()
        Assert.Equal(3, pics.Length)
        Dim size = Function(m As Text.RegularExpressions.Match, g As Integer) Double.Parse(m.Groups(g).Value, Globalization.CultureInfo.InvariantCulture)
        ' Horizontal scale 0.5 halves the first picture's width and vertical scale 2 doubles its
        ' height, within one decimal.
        Assert.Equal(size(pics(0), 1) * 0.5, size(pics(1), 1), 1)
        Assert.Equal(size(pics(0), 2) * 2, size(pics(1), 2), 1)
        ' A scale box that holds no number scales by 0; the temporary metafile is deleted all the same.
        Assert.Equal(0, size(pics(2), 2))
        Assert.False(File.Exists(ses.PathOf("tmp/tempfile.wmf")))
        ' Only the second run set a rotation.
        Assert.Equal({"0", "30", "0"}, pics.Select(Function(m) m.Groups(3).Value))
        ' Each picture's alternative text is the drawing's path.
        Assert.All(pics, Sub(m) Assert.Equal(dwg, m.Groups(4).Value))
    End Sub

    <Fact>
    Public Sub WithoutWordTheExportsSayWordIsNotReadyAndCancelOrEscCloseTheMetafileDialog()
        Dim ses As New HostSession()
        ' Word is never opened here; the line, the table and the layers give TPE, TRP and TTE
        ' something to work on.
        Dim dwg = Drawing(ses, Layered.Concat({"TEXT|handle=A1|position=0,0,0|height=2|text=Plan", "ACAD_TABLE|handle=97|widths=10|heights=3|cell0,0=x"}).ToArray())
        ' Cancel and ESC each close the metafile dialog; the third run goes on, and it, TPE on the
        ' line, TRP and TTE on the table each show a message box closed with OK.
        Dim out = Icad(ses, dwg, "WD2CADTED", "CLICK Cancel", "WD2CADTED", "ESC",
                          "WD2CADTED", "CLICK Accept", "A1", "DIALOG", "CLICK OK", "WD2CADTPE", "94", "DIALOG", "CLICK OK",
                          "WD2CADTRP", "DIALOG", "CLICK OK", "WD2CADTTE", "97", "DIALOG", "CLICK OK", "WORD TYPE", "QUIT")
        ' So the not-ready message shows once for each of those four exports and not for the two
        ' closed dialogs.
        Assert.Equal(4, out.Split({"message: Word Does Not Appear Ready"}, StringSplitOptions.None).Length - 1)
        ' Every typed dialog word found a dialog to act on.
        Assert.DoesNotContain("Unknown dialog word", out)
        Assert.Contains(vbLf & "Word is not running.", out)
    End Sub

    <Fact>
    Public Sub TpeVerticesOfEveryPickedObjectGoToWord()
        Dim ses As New HostSession()
        ' The circle is drawn but not picked, so only the line and the polyline give rows.
        Dim dwg = Drawing(ses, "LINE|handle=94|start=0,0,0|end=10,0,0", "CIRCLE|handle=96|center=5,5,2|radius=1",
                          "LWPOLYLINE|handle=95|closed=1|vertex=0,0,0,0,0|vertex=4,0,0,0,0|vertex=4,3,0,0,0")
        Dim out = Icad(ses, dwg, "WORD OPEN " & Document(ses), "WD2CADTPE", "94 95", "WORD TYPE", "QUIT")
        ' Vertex numbers restart at 1 for each object; ObjectId holds the handle read as
        ' hexadecimal, 94 giving 148 and 95 giving 149.
        Assert.Equal(Rows("Vertex|XCoord|YCoord|ZCoord|ObjectId", "1|0|0|0|148", "2|10|0|0|148",
                          "1|0|0|0|149", "2|4|0|0|149", "3|4|3|0|149", "Report"), Typed(out))
    End Sub

    <Fact>
    Public Sub TrpEveryLayerGoesToWordSortedByNameWithItsStateColourLinetypeWeightTransparencyAndPlotting()
        Dim ses As New HostSession()
        Dim out = Icad(ses, Drawing(ses, Layered), "WORD OPEN " & Document(ses), "WD2CADTRP", "WORD TYPE", "QUIT")
        Dim lines = Typed(out).Split({vbLf}, StringSplitOptions.None)
        Assert.Equal(Rows("Status|Name|On|Freeze|Lock|Color|Linetype|Lineweight|Transparency|PlotStyle|Plot|NewVP|Description"), lines(0))
        ' Layer 0 comes first though the drawing does not list it, and axis before Doors shows
        ' that case is ignored.
        Assert.Equal({"0", "axis", "Doors", "Walls"}, lines.Skip(1).Take(4).Select(Function(l) l.Split(ControlChars.Tab)(1)))
        ' For Walls, lineweight 35 shows as 0.35 mm, alpha 127 as transparency 50, plot=0 as Plot
        ' False and vpfrozen=1 as NewVP True.
        Assert.Contains(Rows("True|Walls|True|False|False|1|DASHED|0.35 mm|50|Thick|False|True|Outer walls"), lines)
        ' Doors is off, frozen and locked, and its unset properties show as Continuous, Default,
        ' 0, Normal and plotting True.
        Assert.Contains(Rows("False|Doors|False|True|True|3|Continuous|Default|0|Normal|True|False|"), lines)
    End Sub

    <Fact>
    Public Sub TteAPickedTableGoesToWordCellByCell()
        Dim ses As New HostSession()
        Dim dwg = Drawing(ses, "CIRCLE|handle=96|center=5,5,0|radius=1",
                          "ACAD_TABLE|handle=97|widths=10,10|heights=3,3|cell0,0=Part|cell0,1=Qty|cell1,0=Pin|cell1,1=6")
        ' The circle is picked first and refused, then the table is picked at the repeated prompt.
        Dim out = Icad(ses, dwg, "WORD OPEN " & Document(ses), "WD2CADTTE", "96", "97", "WORD TYPE", "QUIT")
        Assert.Contains("Select only table objects !!!", out)
        ' The table's cells come row by row, before the document's existing paragraph.
        Assert.Equal(Rows("Part|Qty", "Pin|6", "Report"), Typed(out))
    End Sub

    <Fact>
    Public Sub CjAddsTheDraggedCircle()
        Dim ses As New HostSession(), dwg = ses.PathOf("jig.dwg")
        ' The same jig as in part 001, here in the IntelliCAD host on a new drawing.
        Dim out = Icad(ses, Nothing, "WD2CADCJ", "10,5", "2.5", "MODEMACRO", "SAVE " & dwg, "QUIT")
        Assert.Contains(vbLf & "2.500", out)
        Dim c = Assert.Single(File.ReadAllLines(dwg).Where(Function(l) l.StartsWith("CIRCLE" & vbTab)))
        Assert.Contains(vbTab & "center=10,5,0", c)
        Assert.Contains(vbTab & "radius=2.5", c)
    End Sub

End Class
