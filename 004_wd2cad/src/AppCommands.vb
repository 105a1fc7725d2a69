Imports Bricscad.Runtime

''' <summary>
''' Part 004 holds no version check, so each command calls its sub directly. WD2CADCJ is part
''' 001's, in the other half of this class.
''' </summary>
Partial Public Class AppCommands

    <CommandMethod("WD2CADUS")>
    Public Shared Sub WD2CADUS()
        PriSupport.UpdateDrawing(False)
    End Sub

    <CommandMethod("WD2CADTAE")>
    Public Shared Sub WD2CADTAE()
        AnnoExportSub()
    End Sub

    <CommandMethod("WD2CADTBE")>
    Public Shared Sub WD2CADTBE()
        AttrExportSub()
    End Sub

End Class
