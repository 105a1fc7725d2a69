' Lets the user drag a circle's radius, measured from its fixed center. Sampler stores the cursor
' distance in the shared JigRad field, and Update, run after Sampler reports a change, copies it
' onto the circle and shows it in the status bar through MODEMACRO.
Imports System.Runtime.InteropServices

Imports Bricscad.ApplicationServices
Imports Bricscad.EditorInput
Imports Bricscad.Runtime

Imports Teigha.Runtime
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.Colors
Imports System.Math

Class CircleJig
    Inherits EntityJig

    ''' <summary>
    ''' JigCen stays fixed, and only JigRad changes between samples.
    ''' </summary>
    Dim JigCir As Circle, JigRad As Double, JigCen As Point3d

    Sub New(UseCir As Circle)
        MyBase.New(UseCir)
        JigCir = UseCir
        JigRad = JigCir.Radius
        JigCen = JigCir.Center
    End Sub

    Protected Overloads Overrides Function Update() As Boolean
        JigCir.Radius = JigRad
        ' The "0.000" format shows three decimals, so a radius of 2.5 displays as 2.500.
        Bricscad.ApplicationServices.Application.SetSystemVariable("MODEMACRO", JigCir.Radius.ToString("0.000"))
        Return True
    End Function

    Protected Overloads Overrides Function Sampler(JigPmt As JigPrompts) As SamplerStatus

        Dim jigOpt As New JigPromptDistanceOptions(vbLf & "DS> Radius:")
        jigOpt.BasePoint = JigCen
        jigOpt.UseBasePoint = True
        ' Zero and negative distances are refused at the prompt.
        jigOpt.UserInputControls = (UserInputControls.NoZeroResponseAccepted Or _
                                    UserInputControls.NoNegativeResponseAccepted)
        Dim InRad = JigPmt.AcquireDistance(jigOpt)

        If InRad.Status = PromptStatus.OK Then
            ' Returning NoChange for an unchanged distance skips Update and a needless redraw.
            If InRad.Value = JigRad Then
                Return SamplerStatus.NoChange
            Else
                JigRad = InRad.Value
                Return SamplerStatus.OK
            End If

        Else
            ' Any status other than OK, such as Escape, ends the drag.
            Return SamplerStatus.Cancel
        End If
    End Function
End Class
