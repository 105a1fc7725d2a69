' Stand-in for the CAD host's runtime types and progress meter (a plain replacement, not the host's library).
#If ACAD Then
Namespace Autodesk.AutoCAD.Runtime
#Else
Namespace Teigha.Runtime
#End If
    ''' <summary>The host's progress meter on the status bar, which is the console: each step prints.</summary>
    Public Class ProgressMeter
        Implements IDisposable
        Private Message As String = "", Limit As Integer, Position As Integer, Running As Boolean
        Public Sub Start(displayString As String)
            Message = displayString : Position = 0 : Running = True
            Show("")
        End Sub
        Public Sub SetLimit(max As Integer)
            Limit = max
            Show(" 0/" & Limit)
        End Sub
        Public Sub MeterProgress()
            Position += 1
            Show(" " & Position & "/" & Limit)
        End Sub
        Public Sub [Stop]()
            If Not Running Then Return
            Running = False
            Show(" done")
        End Sub
        Private Sub Show(state As String)
            CadHost.Host.Write(vbLf & "[progress] " & Message & state)
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            [Stop]()
        End Sub
    End Class
End Namespace

#If ACAD Then
Namespace Autodesk.AutoCAD.Runtime
#ElseIf ICAD Then
Namespace Teigha.Runtime
#Else
Namespace Bricscad.Runtime
#End If
    ''' <summary>Marks a shared or instance Sub as a command the user types.</summary>
    <AttributeUsage(AttributeTargets.Method, AllowMultiple:=True)>
    Public NotInheritable Class CommandMethodAttribute
        Inherits Attribute
        Public ReadOnly Property GlobalName As String
        Public Sub New(globalName As String)
            Me.GlobalName = globalName
        End Sub
    End Class

    ''' <summary>The plug-in's start: Initialize runs once when the host loads the assembly.</summary>
    Public Interface IExtensionApplication
        Sub Initialize()
        Sub Terminate()
    End Interface
End Namespace
