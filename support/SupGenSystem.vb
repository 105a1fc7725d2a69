' Files and the message loop: files in use, and paths made relative to a drawing and back.
Public Module SupGenSystem

    ''' <summary>Lets the message queue run, so dialogs, buttons and the clipboard stay live.</summary>
    Public Sub DoEvents()
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>True when another process holds FilNam open so that it cannot be had alone.</summary>
    Public Function FileInUse(ByVal FilNam As String) As Boolean
        If Not IO.File.Exists(FilNam) Then Return False
        Try
            Using FilStm As New IO.FileStream(FilNam, IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.None)
            End Using
            Return False
        Catch eX As IO.IOException
            Return True
        End Try
    End Function

    ''' <summary>True for a path with neither a root ("\", "/", "\\server") nor a drive or scheme ("C:", "file:").</summary>
    Public Function IsRelativeName(ByVal FilNam As String) As Boolean
        If String.IsNullOrEmpty(FilNam) Then Return False
        Return Not (FilNam.StartsWith("\") OrElse FilNam.StartsWith("/") OrElse FilNam.Contains(":"))
    End Function

    ''' <summary>
    ''' The path of TgtFil seen from the folder of the drawing BasFil (".\Doc.rtf", "..\Text\Doc.rtf"),
    ''' or "" when the two share no root, such as on two drives.
    ''' </summary>
    Public Function GetRelativePath(ByVal BasFil As String, ByVal TgtFil As String) As String
        If IsRelativeName(BasFil) OrElse IsRelativeName(TgtFil) Then Return ""
        Dim BasSeg As List(Of String) = PathSegments(BasFil)
        BasSeg.RemoveAt(BasSeg.Count - 1)
        Dim TgtSeg As List(Of String) = PathSegments(TgtFil)
        Dim SamCnt As Integer = 0
        Do While SamCnt < BasSeg.Count AndAlso SamCnt < TgtSeg.Count - 1 AndAlso
                 String.Equals(BasSeg(SamCnt), TgtSeg(SamCnt), StringComparison.OrdinalIgnoreCase)
            SamCnt += 1
        Loop
        ' The roots must agree: the drive or the leading separator, or for "\\server\share\" the
        ' first four segments.
        If SamCnt < If(BasFil.StartsWith("\\") OrElse BasFil.StartsWith("//"), 4, 1) Then Return ""
        Dim RelSeg As New List(Of String)
        If SamCnt = BasSeg.Count Then RelSeg.Add(".")
        For UppIdx As Integer = SamCnt To BasSeg.Count - 1
            RelSeg.Add("..")
        Next
        RelSeg.AddRange(TgtSeg.Skip(SamCnt))
        Return String.Join(IO.Path.DirectorySeparatorChar.ToString, RelSeg)
    End Function

    ''' <summary>The full path that the relative RelFil names, seen from the folder of the drawing BasFil.</summary>
    Public Function GetRelativeRev(ByVal BasFil As String, ByVal RelFil As String) As String
        Dim PthSeg As List(Of String) = PathSegments(BasFil)
        PthSeg.RemoveAt(PthSeg.Count - 1)
        For Each RelPrt As String In PathSegments(RelFil)
            Select Case RelPrt
                Case "", "."
                Case ".."
                    If PthSeg.Count > 1 Then PthSeg.RemoveAt(PthSeg.Count - 1)
                Case Else
                    PthSeg.Add(RelPrt)
            End Select
        Next
        Return String.Join(IO.Path.DirectorySeparatorChar.ToString, PthSeg)
    End Function

    ''' <summary>The folders and file name of a path written with "\" or "/"; a leading separator gives "" first.</summary>
    Private Function PathSegments(ByVal FilNam As String) As List(Of String)
        Return New List(Of String)(FilNam.Split({"\"c, "/"c}))
    End Function

End Module
