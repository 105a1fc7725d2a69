' Stand-in for the CAD host's runtime types (a plain replacement, not the host's library).
#If ACAD Then
Namespace Autodesk.AutoCAD.Runtime
#Else
Namespace Teigha.Runtime
#End If
    ''' <summary>The run-time class of a database object, as the selection filters and allowed classes see it.</summary>
    Public Class RXClass
        Public ReadOnly Property Name As String
        Public ReadOnly Property DxfName As String
        Friend Sub New(name As String, dxfName As String)
            Me.Name = name : Me.DxfName = dxfName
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
