' Stand-in for the CAD host's editor (a plain replacement, not the host's library): prompts read
' their answers from the host's typed input, messages go to standard output.
#If ACAD Then
Namespace Autodesk.AutoCAD.EditorInput
#ElseIf ICAD Then
Namespace IntelliCAD.EditorInput
#Else
Namespace Bricscad.EditorInput
#End If

    Public Enum PromptStatus
        None = 5000
        Modeless = 5027
        Other = 5028
        OK = 5100
        Keyword = -5005
        Cancel = -5002
        [Error] = -5001
    End Enum

    <Flags>
    Public Enum UserInputControls
        GovernedByOrthoMode = 1
        NullResponseAccepted = 2
        DontEchoCancelForCtrlC = 4
        DontUpdateLastPoint = 8
        NoDwgLimitsChecking = 16
        NoZeroResponseAccepted = 32
        NoNegativeResponseAccepted = 64
        Accept3dCoordinates = 128
    End Enum

    Public Enum SamplerStatus
        OK = 0
        NoChange = 1
        Cancel = 2
    End Enum

    Public MustInherit Class PromptOptions
        Public Property Message As String
        Public Property AllowNone As Boolean
        Protected Sub New(message As String)
            Me.Message = message
        End Sub
    End Class

    Public Class PromptPointOptions
        Inherits PromptOptions
        Public Property BasePoint As Point3d
        Public Property UseBasePoint As Boolean
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class PromptDistanceOptions
        Inherits PromptOptions
        Public Property BasePoint As Point3d
        Public Property UseBasePoint As Boolean
        Public Property AllowZero As Boolean = True
        Public Property AllowNegative As Boolean = True
        Public Property DefaultValue As Double
        Public Property UseDefaultValue As Boolean
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class PromptEntityOptions
        Inherits PromptOptions
        Friend RejectMessage As String
        Friend ReadOnly Allowed As New List(Of KeyValuePair(Of Type, Boolean))
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Sub SetRejectMessage(message As String)
            RejectMessage = message
        End Sub
        ''' <summary>Only entities of this class (or, without exactMatch, derived from it) may be picked; needs the reject message first.</summary>
        Public Sub AddAllowedClass(type As Type, exactMatch As Boolean)
            If RejectMessage Is Nothing Then Throw New InvalidOperationException("eNotApplicable: SetRejectMessage must come before AddAllowedClass")
            Allowed.Add(New KeyValuePair(Of Type, Boolean)(type, exactMatch))
        End Sub
        Friend Function IsAllowed(ent As Entity) As Boolean
            Return Allowed.Count = 0 OrElse Allowed.Any(Function(a) If(a.Value, ent.GetType() Is a.Key, a.Key.IsInstanceOfType(ent)))
        End Function
    End Class

    Public Class KeywordCollection
        Friend ReadOnly Names As New List(Of String)
        Public Property [Default] As String
        Public Sub Add(globalName As String)
            Names.Add(globalName)
        End Sub
        ''' <summary>The keyword a typed word means: its whole name or a prefix of one name alone, in any case.</summary>
        Friend Function Match(text As String) As String
            If String.IsNullOrEmpty(text) Then Return Nothing
            Dim whole = Names.FirstOrDefault(Function(n) n.Equals(text, StringComparison.OrdinalIgnoreCase))
            If whole IsNot Nothing Then Return whole
            Dim starts = Names.Where(Function(n) n.StartsWith(text, StringComparison.OrdinalIgnoreCase)).ToList()
            Return If(starts.Count = 1, starts(0), Nothing)
        End Function
    End Class

    Public Class PromptKeywordOptions
        Inherits PromptOptions
        Public ReadOnly Property Keywords As New KeywordCollection()
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class PromptResult
        Public ReadOnly Property Status As PromptStatus
        Public ReadOnly Property StringResult As String
        Friend Sub New(status As PromptStatus, Optional text As String = "")
            Me.Status = status : StringResult = text
        End Sub
    End Class

    Public Class PromptPointResult
        Inherits PromptResult
        Public ReadOnly Property Value As Point3d
        Friend Sub New(status As PromptStatus, Optional value As Point3d = Nothing)
            MyBase.New(status)
            Me.Value = value
        End Sub
    End Class

    Public Class PromptEntityResult
        Inherits PromptResult
        Public ReadOnly Property ObjectId As ObjectId
        Public ReadOnly Property PickedPoint As Point3d
        Friend Sub New(status As PromptStatus, Optional id As ObjectId = Nothing, Optional picked As Point3d = Nothing)
            MyBase.New(status)
            ObjectId = id : PickedPoint = picked
        End Sub
    End Class

    Public Class PromptDoubleResult
        Inherits PromptResult
        Public ReadOnly Property Value As Double
        Friend Sub New(status As PromptStatus, Optional value As Double = 0)
            MyBase.New(status)
            Me.Value = value
        End Sub
    End Class

    Partial Public Class Editor
        Private Shared ReadOnly Inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
        Friend ReadOnly Doc As Document

        Friend Sub New(doc As Document)
            Me.Doc = doc
        End Sub

        Public ReadOnly Property Document As Document
            Get
                Return Doc
            End Get
        End Property

        Public Sub WriteMessage(message As String)
            CadHost.Host.Write(message)
        End Sub
        Public Sub WriteMessage(message As String, ParamArray parameter As Object())
            CadHost.Host.Write(String.Format(message, parameter))
        End Sub

        Public Sub Regen()
            WriteMessage(vbLf & "Regenerating model.")
        End Sub
        Public Sub UpdateScreen()
        End Sub

        Public Function GetPoint(message As String) As PromptPointResult
            Return GetPoint(New PromptPointOptions(message))
        End Function
        Public Function GetPoint(options As PromptPointOptions) As PromptPointResult
            Do
                Dim text = CadHost.Host.Prompt(options.Message)
                If text Is Nothing OrElse IsEscape(text) Then Return New PromptPointResult(PromptStatus.Cancel)
                If text = "" Then
                    If options.AllowNone Then Return New PromptPointResult(PromptStatus.None)
                    WriteMessage(vbLf & "Point or option keyword required.")
                    Continue Do
                End If
                Dim p As Point3d
                If TryParsePoint(text, p) Then Return New PromptPointResult(PromptStatus.OK, p)
                WriteMessage(vbLf & "Invalid point.")
            Loop
        End Function

        Public Function GetDistance(message As String) As PromptDoubleResult
            Return GetDistance(New PromptDistanceOptions(message))
        End Function
        Public Function GetDistance(options As PromptDistanceOptions) As PromptDoubleResult
            Return ReadDistance(options.Message, options.UseBasePoint, options.BasePoint, options.AllowZero, options.AllowNegative,
                                If(options.UseDefaultValue, CType(options.DefaultValue, Double?), Nothing), options.AllowNone)
        End Function

        ''' <summary>A distance typed as a number, as a point measured from the base point, or as two points.</summary>
        Friend Shared Function ReadDistance(message As String, useBase As Boolean, basePoint As Point3d, allowZero As Boolean, allowNegative As Boolean,
                                            defaultValue As Double?, allowNone As Boolean) As PromptDoubleResult
            Do
                Dim text = CadHost.Host.Prompt(message)
                If text Is Nothing OrElse IsEscape(text) Then Return New PromptDoubleResult(PromptStatus.Cancel)
                Dim value As Double, p As Point3d
                If text = "" Then
                    If defaultValue.HasValue Then Return New PromptDoubleResult(PromptStatus.OK, defaultValue.Value)
                    If allowNone Then Return New PromptDoubleResult(PromptStatus.None)
                    CadHost.Host.Write(vbLf & "Requires numeric distance or two points.")
                    Continue Do
                ElseIf Double.TryParse(text, Globalization.NumberStyles.Float, Inv, value) Then
                ElseIf useBase AndAlso TryParsePoint(text, p) Then
                    value = basePoint.DistanceTo(p)
                ElseIf TryParsePoint(text, p) Then
                    ' The first of two points picked: the distance runs to the second.
                    Dim second = CadHost.Host.Prompt("Specify second point:"), q As Point3d
                    If second Is Nothing OrElse IsEscape(second) Then Return New PromptDoubleResult(PromptStatus.Cancel)
                    If Not TryParsePoint(second, q) Then CadHost.Host.Write(vbLf & "Requires numeric distance or two points.") : Continue Do
                    value = p.DistanceTo(q)
                Else
                    CadHost.Host.Write(vbLf & "Requires numeric distance or two points.")
                    Continue Do
                End If
                If value = 0 AndAlso Not allowZero Then
                    CadHost.Host.Write(vbLf & "Requires a nonzero value.")
                ElseIf value < 0 AndAlso Not allowNegative Then
                    CadHost.Host.Write(vbLf & "Value must be positive.")
                Else
                    Return New PromptDoubleResult(PromptStatus.OK, value)
                End If
            Loop
        End Function

        ''' <summary>Picks one entity by its typed handle; a class that is not allowed gets the reject message and the prompt again.</summary>
        Public Function GetEntity(options As PromptEntityOptions) As PromptEntityResult
            Do
                Dim text = CadHost.Host.Prompt(options.Message)
                If text Is Nothing OrElse IsEscape(text) Then Return New PromptEntityResult(PromptStatus.Cancel)
                If text = "" Then Return New PromptEntityResult(If(options.AllowNone, PromptStatus.None, PromptStatus.Error))
                Dim ent = EntityByHandle(text)
                If ent Is Nothing Then
                    WriteMessage(vbLf & "No entity with handle " & text & ".")
                ElseIf Not options.IsAllowed(ent) Then
                    WriteMessage(options.RejectMessage)
                Else
                    Dim picked As Point3d
                    Try
                        picked = ent.GeometricExtents.MinPoint
                    Catch ex As InvalidOperationException
                    End Try
                    Return New PromptEntityResult(PromptStatus.OK, ent.ObjectId, picked)
                End If
            Loop
        End Function

        ''' <summary>Asks for one of the keywords: typed in full or by a unique prefix, in any case; with AllowNone an empty answer takes the default.</summary>
        Public Function GetKeywords(options As PromptKeywordOptions) As PromptResult
            Dim kws = options.Keywords
            Dim def = kws.Match(kws.Default)
            Dim message = options.Message.TrimEnd().TrimEnd(":"c) & " [" & String.Join("/", kws.Names) & "]" & If(def Is Nothing, "", " <" & def & ">") & ":"
            Do
                Dim text = CadHost.Host.Prompt(message)
                If text Is Nothing OrElse IsEscape(text) Then Return New PromptResult(PromptStatus.Cancel)
                If text = "" AndAlso options.AllowNone Then Return If(def Is Nothing, New PromptResult(PromptStatus.None), New PromptResult(PromptStatus.OK, def))
                Dim k = kws.Match(text)
                If k IsNot Nothing Then Return New PromptResult(PromptStatus.OK, k)
                WriteMessage(vbLf & "Invalid option keyword.")
            Loop
        End Function

        ''' <summary>The entity of the drawing's current space with a typed (hex) handle; Nothing when there is none.</summary>
        Friend Function EntityByHandle(text As String) As Entity
            Dim h As Long
            If Not Long.TryParse(text, Globalization.NumberStyles.HexNumber, Inv, h) Then Return Nothing
            Dim db = Doc.Database
            Dim id = db.GetObjectId(False, New Handle(h), 0)
            Dim ent = If(id.IsNull, Nothing, TryCast(id.GetObjectInternal(), Entity))
            If ent Is Nothing OrElse ent.IsErased OrElse ent.OwnerId <> db.CurrentSpaceId Then Return Nothing
            Return ent
        End Function

        ''' <summary>Drags a jig: each typed answer is one sample; the drag ends with the first answer that is not refused.</summary>
        Public Function Drag(jig As Jig) As PromptResult
            Dim ent = TryCast(jig, EntityJig)
            If ent Is Nothing Then Return New PromptResult(PromptStatus.Error)
            Select Case ent.Sample(New JigPrompts())
                Case SamplerStatus.OK
                    ent.Apply()
                    Return New PromptResult(PromptStatus.OK)
                Case SamplerStatus.NoChange
                    Return New PromptResult(PromptStatus.OK)
                Case Else
                    Return New PromptResult(PromptStatus.Cancel)
            End Select
        End Function

        Friend Shared Function IsEscape(text As String) As Boolean
            Return text.Equals("ESC", StringComparison.OrdinalIgnoreCase) OrElse text = ChrW(27)
        End Function

        Friend Shared Function TryParsePoint(text As String, ByRef p As Point3d) As Boolean
            Dim parts = text.Split(","c)
            If parts.Length < 2 OrElse parts.Length > 3 Then Return False
            Dim v(2) As Double
            For i As Integer = 0 To parts.Length - 1
                If Not Double.TryParse(parts(i).Trim(), Globalization.NumberStyles.Float, Inv, v(i)) Then Return False
            Next
            p = New Point3d(v(0), v(1), v(2))
            Return True
        End Function
    End Class

    Public MustInherit Class Jig
    End Class

    Public MustInherit Class EntityJig
        Inherits Jig
        Private ReadOnly JigEntity As Entity
        Protected Sub New(entity As Entity)
            JigEntity = entity
        End Sub
        Public ReadOnly Property Entity As Entity
            Get
                Return JigEntity
            End Get
        End Property
        Protected MustOverride Function Sampler(prompts As JigPrompts) As SamplerStatus
        Protected MustOverride Function Update() As Boolean
        Friend Function Sample(prompts As JigPrompts) As SamplerStatus
            Return Sampler(prompts)
        End Function
        Friend Function Apply() As Boolean
            Return Update()
        End Function
    End Class

    Public Class JigPromptDistanceOptions
        Public Property Message As String
        Public Property BasePoint As Point3d
        Public Property UseBasePoint As Boolean
        Public Property UserInputControls As UserInputControls
        Public Sub New(message As String)
            Me.Message = message
        End Sub
    End Class

    Public Class JigPrompts
        Friend Sub New()
        End Sub
        Public Function AcquireDistance(options As JigPromptDistanceOptions) As PromptDoubleResult
            Dim ctl = options.UserInputControls
            Return Editor.ReadDistance(options.Message, options.UseBasePoint, options.BasePoint,
                                       (ctl And UserInputControls.NoZeroResponseAccepted) = 0,
                                       (ctl And UserInputControls.NoNegativeResponseAccepted) = 0,
                                       Nothing, (ctl And UserInputControls.NullResponseAccepted) <> 0)
        End Function
    End Class

End Namespace
