' Stand-in for the CAD host's object selection (a plain replacement, not the host's library):
' selection filters, GetSelection answered with ALL or entity handles, and SelectAll. Entities are
' those of the current space of the editor's drawing.
#If ACAD Then
Namespace Autodesk.AutoCAD.EditorInput
#ElseIf ICAD Then
Namespace IntelliCAD.EditorInput
#Else
Namespace Bricscad.EditorInput
#End If

    ''' <summary>Entries of DXF code and value that an entity must all match: 0 its type name, 8 its layer,
    ''' 1001 an application it has xdata of. A value is a comma list of names with * and ? wild cards.</summary>
    Public Class SelectionFilter
        Private ReadOnly Values As TypedValue()
        Public Sub New(value As TypedValue())
            Values = value
        End Sub
        Friend Function Matches(ent As Entity) As Boolean
            For Each tv In Values
                Dim pattern = Convert.ToString(tv.Value, Globalization.CultureInfo.InvariantCulture)
                Select Case tv.TypeCode
                    Case 0
                        If Not Fits(ent.DxfName, pattern) Then Return False
                    Case 8
                        If Not Fits(ent.Layer, pattern) Then Return False
                    Case 1001
                        Dim xd = ent.XData
                        If xd Is Nothing OrElse Not xd.Cast(Of TypedValue)().Any(Function(x) x.TypeCode = 1001 AndAlso Fits(CStr(x.Value), pattern)) Then Return False
                    Case Else
                        Throw New NotSupportedException("eInvalidInput: the stand-in filters on DXF codes 0, 8 and 1001, not " & tv.TypeCode)
                End Select
            Next
            Return True
        End Function
        Private Shared Function Fits(name As String, pattern As String) As Boolean
            Return pattern.Split(","c).Any(Function(p) name.ToUpperInvariant() Like p.Trim().ToUpperInvariant())
        End Function
    End Class

    Public Class PromptSelectionOptions
        Public Property MessageForAdding As String = "Select objects:"
        Public Property SingleOnly As Boolean
    End Class

    Public Class SelectedObject
        Public ReadOnly Property ObjectId As ObjectId
        Friend Sub New(id As ObjectId)
            ObjectId = id
        End Sub
    End Class

    ''' <summary>The picked entities; For Each gives each as a SelectedObject.</summary>
    Public Class SelectionSet
        Implements IEnumerable
        Private ReadOnly Ids As ObjectId()
        Friend Sub New(ids As IEnumerable(Of ObjectId))
            Me.Ids = ids.ToArray()
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return Ids.Length
            End Get
        End Property
        Public Function GetObjectIds() As ObjectId()
            Return CType(Ids.Clone(), ObjectId())
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Ids.Select(Function(id) New SelectedObject(id)).GetEnumerator()
        End Function
    End Class

    Public Class PromptSelectionResult
        Public ReadOnly Property Status As PromptStatus
        Public ReadOnly Property Value As SelectionSet
        Friend Sub New(found As List(Of Entity))
            If found.Count = 0 Then
                Status = PromptStatus.Error
            Else
                Status = PromptStatus.OK
                Value = New SelectionSet(found.Select(Function(e) e.ObjectId))
            End If
        End Sub
        Friend Sub New(status As PromptStatus)
            Me.Status = status
        End Sub
    End Class

    Partial Public Class Editor
        Public Function GetSelection(filter As SelectionFilter) As PromptSelectionResult
            Return GetSelection(New PromptSelectionOptions(), filter)
        End Function
        ''' <summary>Asks for objects: ALL (every entity), or entity handles separated by spaces; the filter
        ''' keeps those that match. Nothing kept, an empty answer or ESC: a non-OK status and no Value.</summary>
        Public Function GetSelection(options As PromptSelectionOptions, filter As SelectionFilter) As PromptSelectionResult
            Dim text = CadHost.Host.Prompt(options.MessageForAdding)
            If text Is Nothing OrElse IsEscape(text) Then Return New PromptSelectionResult(PromptStatus.Cancel)
            If text = "" Then Return New PromptSelectionResult(PromptStatus.Error)
            Dim found As New List(Of Entity)
            If text.Equals("ALL", StringComparison.OrdinalIgnoreCase) Then
                found = SpaceEntities()
            Else
                For Each h In text.Split({" "c, ","c}, StringSplitOptions.RemoveEmptyEntries)
                    Dim ent = EntityByHandle(h)
                    If ent Is Nothing Then
                        WriteMessage(vbLf & "No entity with handle " & h & ".")
                    ElseIf Not found.Contains(ent) Then
                        found.Add(ent)
                    End If
                Next
            End If
            Dim kept = found.Where(Function(e) filter Is Nothing OrElse filter.Matches(e)).ToList()
            WriteMessage(vbLf & found.Count & " found")
            If kept.Count < found.Count Then WriteMessage(vbLf & (found.Count - kept.Count) & " filtered out")
            If options.SingleOnly AndAlso kept.Count > 1 Then kept.RemoveRange(1, kept.Count - 1)
            Return New PromptSelectionResult(kept)
        End Function

        ''' <summary>Every entity that matches the filter, without asking; none: a non-OK status and no Value.</summary>
        Public Function SelectAll(filter As SelectionFilter) As PromptSelectionResult
            Return New PromptSelectionResult(SpaceEntities().Where(Function(e) filter Is Nothing OrElse filter.Matches(e)).ToList())
        End Function

        Private Function SpaceEntities() As List(Of Entity)
            Dim space = DirectCast(Doc.Database.CurrentSpaceId.GetObjectInternal(), BlockTableRecord)
            Return space.Cast(Of ObjectId)().Select(Function(id) DirectCast(id.GetObjectInternal(), Entity)).ToList()
        End Function
    End Class

End Namespace
