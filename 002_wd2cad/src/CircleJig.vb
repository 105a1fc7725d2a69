' Lets the user drag a circle's radius interactively. Sampler reads a distance measured from the
' circle's fixed center and stores it. Update then applies that radius to the circle and shows it,
' to three decimals, in MODEMACRO.
Imports IntelliCAD.ApplicationServices
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports IntelliCAD.EditorInput

Friend Class CircleJig
    Inherits EntityJig
    Dim JigCir As Circle
    Dim JigRad As Double
    Dim JigCen As Point3d

    Sub New(UseCir As Circle)
        MyBase.New(UseCir)
        JigCir = UseCir
        JigRad = JigCir.Radius
        ' The center is captured once, so every distance is measured from where the circle
        ' started.
        JigCen = JigCir.Center
    End Sub
    Protected Overrides Function Update() As Boolean
        JigCir.Radius = JigRad
        Core.Application.SetSystemVariable("MODEMACRO", JigCir.Radius.ToString("0.000"))
        Return True
    End Function
    Protected Overrides Function Sampler(JigPmt As JigPrompts) As SamplerStatus
        Dim JigDst As New JigPromptDistanceOptions(vbLf & "DS> Radius:")
        JigDst.BasePoint = JigCen
        JigDst.UseBasePoint = True
        ' Zero and negative distances are refused, so the radius stays positive.
        JigDst.UserInputControls = UserInputControls.NoZeroResponseAccepted Or UserInputControls.NoNegativeResponseAccepted
        Dim JigDs As PromptDoubleResult = JigPmt.AcquireDistance(JigDst)
        If JigDs.Status = PromptStatus.OK Then
            ' Returning NoChange for an unchanged distance lets the jig skip Update and the
            ' redraw.
            If JigDs.Value = JigRad Then
                Return SamplerStatus.NoChange
            Else
                JigRad = JigDs.Value
                Return SamplerStatus.OK
            End If
        Else
            Return SamplerStatus.Cancel
        End If
    End Function
End Class
