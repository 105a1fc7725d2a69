Imports Autodesk.AutoCAD.ApplicationServices.Core

Partial Public Module AppSupport
    Public Function VersionNum(Optional CurEdt As Object = Nothing) As Single
        Dim rtnVal As Single = 0.0
        rtnVal = Val(Application.GetSystemVariable("ACADVER"))     '24.1s (LMS Tech)
        Return CSng(rtnVal.ToString("0.0"))
    End Function
    ' Release 24 (AutoCAD 2021 to 2024) is the last that loads a .NET Framework add-in.
    Public Function VersionMax() As Single
        Return 24.99
    End Function
End Module
