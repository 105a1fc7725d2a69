' Stand-in for the CAD host's application, documents and system variables (a plain replacement,
' not the host's library).
#If ACAD Then
Namespace Autodesk.AutoCAD.ApplicationServices.Core
#ElseIf ICAD Then
Namespace IntelliCAD.ApplicationServices.Core
#Else
Namespace Bricscad.ApplicationServices
#End If
    Partial Public NotInheritable Class Application
        Private Sub New()
        End Sub
        Public Shared ReadOnly Property DocumentManager As DocumentCollection
            Get
                Return CadHost.Host.Documents
            End Get
        End Property
        ''' <summary>A system variable's value; an unknown name throws, as in the host.</summary>
        Public Shared Function GetSystemVariable(name As String) As Object
            Return CadHost.Host.GetVariable(name)
        End Function
        Public Shared Sub SetSystemVariable(name As String, value As Object)
            CadHost.Host.SetVariable(name, value)
        End Sub
    End Class
End Namespace

#If ACAD Then
Namespace Autodesk.AutoCAD.ApplicationServices
#ElseIf ICAD Then
Namespace IntelliCAD.ApplicationServices
#Else
Namespace Bricscad.ApplicationServices
#End If
    Partial Public NotInheritable Class Application
    End Class

    Public Class Document
        Public ReadOnly Property Database As Database
        Public ReadOnly Property Editor As Editor
        Friend Sub New(db As Database)
            Me.Database = db
            Editor = New Editor(Me)
        End Sub
        ''' <summary>The drawing's full file name; an untitled drawing has its name alone.</summary>
        Public ReadOnly Property Name As String
            Get
                Return If(Database.Filename <> "", Database.Filename, CadHost.Host.UntitledName)
            End Get
        End Property
        Public ReadOnly Property IsNamedDrawing As Boolean
            Get
                Return Database.Filename <> ""
            End Get
        End Property
    End Class

    Public Class DocumentCollectionEventArgs
        Inherits EventArgs
        Public ReadOnly Property Document As Document
        Friend Sub New(doc As Document)
            Document = doc
        End Sub
    End Class

    Public Delegate Sub DocumentCollectionEventHandler(sender As Object, e As DocumentCollectionEventArgs)

    Public Class DocumentCollection
        Implements IEnumerable
        Private ReadOnly Docs As New List(Of Document)
        Public Property MdiActiveDocument As Document
        Public Event DocumentCreated As DocumentCollectionEventHandler

        Public ReadOnly Property Count As Integer
            Get
                Return Docs.Count
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Docs.GetEnumerator()
        End Function

        ''' <summary>Opens a drawing (a new untitled one for Nothing) as the active document and raises DocumentCreated.</summary>
        Public Function Open(fileName As String, Optional forReadOnly As Boolean = False) As Document
            Dim db As Database
            If fileName Is Nothing Then
                db = New Database(True, False)
            Else
                db = New Database(False, False)
                db.ReadDwgFile(fileName, IO.FileShare.ReadWrite, False, Nothing)
            End If
            Dim doc As New Document(db)
            Docs.Add(doc)
            MdiActiveDocument = doc
            RaiseEvent DocumentCreated(Me, New DocumentCollectionEventArgs(doc))
            Return doc
        End Function

        Friend Sub Close(doc As Document)
            Docs.Remove(doc)
            If MdiActiveDocument Is doc Then MdiActiveDocument = Docs.LastOrDefault()
        End Sub
    End Class
End Namespace
