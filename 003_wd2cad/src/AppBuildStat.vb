''' <summary>
''' Holds the build-wide demo flag and the message that tells a demo user the drawing exceeds the
''' object limit.
''' </summary>
Public Module AppBuildStat

    Public Const IsDemo As Boolean = False

    ''' <summary>
    ''' LimCnt, 25 unless given, is written into the text; each line ends with Chr(13).
    ''' </summary>
    Public Sub DemoMessage(Optional ByVal LimCnt As Int32 = 25)

        Dim kwstr As String = ""

        kwstr &= "Welcome to the WD2CAD Demo" & Chr(13)
        kwstr &= "" & Chr(13)
        kwstr &= "This demo is designed to work only in drawings" & Chr(13)
        kwstr &= "that contain less than " & LimCnt.ToString & " objects.  Please open" & Chr(13)
        kwstr &= "or create a a drawing containing fewer objects." & Chr(13)
        kwstr &= "" & Chr(13)
        kwstr &= "The purchased version does not have this limitation." & Chr(13)
        kwstr &= "AlreMex Website: http://www.alremex.example" & Chr(13)
        kwstr &= "" & Chr(13)

        MsgBox(kwstr, MsgBoxStyle.Information, "WD2CAD Demo")
        ' Lets pending window messages be processed once the box is dismissed.
        DoEvents()

    End Sub

End Module
