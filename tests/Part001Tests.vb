Imports System.IO
Imports Xunit

Public Class Part001Tests

    ''' <summary>
    ''' The host saves a drawing as text, one object per line with tab-separated fields, so each
    ''' circle is one line beginning CIRCLE and a tab.
    ''' </summary>
    Private Shared Function Circles(drawing As String) As String()
        Return File.ReadAllLines(drawing).Where(Function(l) l.StartsWith("CIRCLE" & vbTab)).ToArray()
    End Function

    <Fact>
    Public Sub CircleJigAddsTheDraggedCircle()
        Dim ses As New HostSession(), dwg = ses.PathOf("jig.dwg")
        Dim out = ses.Run("bcad", HostSession.Plugin("001"), Nothing, "WD2CADCJ", "10,5", "2.5", "MODEMACRO", "SAVE " & dwg, "QUIT")
        ' The radius must show with three decimals at the start of a line.
        Assert.Contains(vbLf & "2.500", out)
        Dim c = Assert.Single(Circles(dwg))
        Assert.Contains(vbTab & "center=10,5,0", c)
        Assert.Contains(vbTab & "radius=2.5", c)
    End Sub

    <Fact>
    Public Sub RefusedRadiusIsAskedAgainAndEscAddsNothing()
        Dim ses As New HostSession(), dwg = ses.PathOf("esc.dwg")
        ' Both 0 and -1 are refused, each with its own message, so the radius prompt comes three
        ' times before ESC ends the command.
        Dim out = ses.Run("bcad", HostSession.Plugin("001"), Nothing, "WD2CADCJ", "1,1", "0", "-1", "ESC", "SAVE " & dwg, "QUIT")
        Assert.Contains("Requires a nonzero value.", out)
        Assert.Contains("Value must be positive.", out)
        Assert.Equal(3, out.Split({"DS> Radius:"}, StringSplitOptions.None).Length - 1)
        Assert.Empty(Circles(dwg))
    End Sub

End Class
