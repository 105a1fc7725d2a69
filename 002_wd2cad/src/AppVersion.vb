' Reads the host's version from its ICADVER system variable as a one-decimal number; VersionMax
' returns a fixed upper value.
Imports IntelliCAD.ApplicationServices.Core

Partial Public Module AppSupport
    Public Function VersionNum(Optional CurEdt As Object = Nothing) As Single
        Dim rtnVal As Single = 0.0
        rtnVal = Val(Application.GetSystemVariable("ICADVER"))     '18.1.6.0
        Return CSng(rtnVal.ToString("0.0"))
    End Function
    Public Function VersionMax() As Single
        Return 10.99
    End Function
End Module
