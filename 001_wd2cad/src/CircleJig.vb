' Lets the user size a circle by dragging a distance out from its fixed center, redrawing the
' circle and showing its current radius, to three decimals, in the status bar.
Option Explicit On
Imports Bricscad.ApplicationServices
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Bricscad.EditorInput


Friend Class CircleJig
    Inherits EntityJig
    Private JigCir As Circle
    ''' <summary>
    ''' Latest sampled radius; Sampler stores it and Update copies it onto the circle.
    ''' </summary>
    Private JigRad As Double
    Private JigCen As Point3d

    Public Sub New(UseCir As Circle)
        MyBase.New(UseCir)
        JigCir = UseCir
        JigRad = JigCir.Radius
        JigCen = JigCir.Center
    End Sub

    Protected Overrides Function Update() As Boolean
        JigCir.Radius = JigRad
        Application.SetSystemVariable("MODEMACRO", JigCir.Radius.ToString("0.000"))
        Return True
    End Function

    Protected Overrides Function Sampler(JigPmt As JigPrompts) As SamplerStatus
        Dim JigDst As New JigPromptDistanceOptions(vbLf + "DS> Radius:")
        With JigDst
            .BasePoint = JigCen
            .UseBasePoint = True
            ' Zero and negative distances are rejected, so the radius stays positive.
            .UserInputControls = UserInputControls.NoZeroResponseAccepted Or UserInputControls.NoNegativeResponseAccepted
        End With

        Dim JigDs As PromptDoubleResult = JigPmt.AcquireDistance(JigDst)
        If JigDs.Status <> PromptStatus.OK Then Return SamplerStatus.Cancel

        ' An unchanged distance returns NoChange, so nothing is redrawn; a new one returns OK and
        ' Update applies it.
        If JigDs.Value <> JigRad Then
            JigRad = JigDs.Value
            Return SamplerStatus.OK
        Else
            Return SamplerStatus.NoChange
        End If
    End Function
End Class
