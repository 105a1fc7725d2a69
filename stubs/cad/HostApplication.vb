' Stand-in for the CAD host's COM application object (a plain replacement, not the host): the class
' that CreateObject finds by the host's ProgId, reached late bound. A "second instance" runs in this
' same process: its Documents.Open opens the drawing as the active document (DocumentCreated runs
' the plug-in's handler), Close(True) saves and closes it, Quit closes what it opened.
Imports System.Runtime.InteropServices

Namespace CadHost
    <ComVisible(True), ProgId(Host.ComProgId)>
    Public Class HostApplication
        ''' <summary>The instance of the running host (Application.AcadApplication).</summary>
        Friend Shared ReadOnly Running As New HostApplication()
        Private Shared ReadOnly Options As New HostPreferences()
        Friend ReadOnly Opened As New List(Of HostDocument)

        Public Property Visible As Boolean = True
        Public ReadOnly Property Documents As HostDocuments
        Public Sub New()
            Documents = New HostDocuments(Me)
        End Sub

        Public ReadOnly Property ActiveDocument As HostDocument
            Get
                Dim doc = Host.Documents.MdiActiveDocument
                Return If(doc Is Nothing, Nothing, New HostDocument(Me, doc))
            End Get
        End Property
        Public ReadOnly Property Preferences As HostPreferences
            Get
                Return Options
            End Get
        End Property
        Public ReadOnly Property MenuGroups As MenuGroups
            Get
                Return MenuGroups.Loaded
            End Get
        End Property

        ''' <summary>Shows the box between two corners (arrays x, y[, z]) in the main window: prints it and sets VIEWCTR and VIEWSIZE.</summary>
        Public Sub ZoomWindow(lowerLeft As Object, upperRight As Object)
            Dim a = CType(lowerLeft, Double()), b = CType(upperRight, Double())
            Dim w = Math.Abs(b(0) - a(0)), h = Math.Abs(b(1) - a(1))
            Dim screen = Host.MainBounds
            ' The view's height is the box's, or more when the box is wider than the window's shape.
            Dim size = Math.Max(h, w * screen.Height / screen.Width)
            Dim center As New Point3d((a(0) + b(0)) / 2, (a(1) + b(1)) / 2, 0)
            Host.SetVariable("VIEWCTR", center)
            Host.SetVariable("VIEWSIZE", size)
            Host.Write(String.Format(Globalization.CultureInfo.InvariantCulture, "{0}Zoom window {1},{2} to {3},{4}: center {5},{6}, height {7}",
                                     vbLf, a(0), a(1), b(0), b(1), center.X, center.Y, size))
        End Sub

        ''' <summary>Closes, without saving, the drawings this instance opened and are still open.</summary>
        Public Sub Quit()
            For Each d In Opened.ToList()
                d.Close(False)
            Next
        End Sub
    End Class

    Public Class HostDocuments
        Private ReadOnly App As HostApplication
        Friend Sub New(app As HostApplication)
            Me.App = app
        End Sub
        ''' <summary>Opens a drawing as the active document; DocumentCreated is raised as for any drawing opened.</summary>
        Public Function Open(name As String) As HostDocument
            Dim d As New HostDocument(App, Host.Documents.Open(IO.Path.GetFullPath(name)))
            App.Opened.Add(d)
            Host.Write(vbLf & "Opened " & d.FullName)
            Return d
        End Function
    End Class

    Public Class HostDocument
        Private ReadOnly App As HostApplication
        Private ReadOnly Doc As Document
        Friend Sub New(app As HostApplication, doc As Document)
            Me.App = app : Me.Doc = doc
        End Sub
        Public ReadOnly Property Name As String
            Get
                Return IO.Path.GetFileName(Doc.Name)
            End Get
        End Property
        Public ReadOnly Property FullName As String
            Get
                Return Doc.Name
            End Get
        End Property
        ''' <summary>Closes the drawing, saved first when saveChanges; the previous drawing becomes active.</summary>
        Public Sub Close(Optional saveChanges As Boolean = True)
            If saveChanges Then
                If Doc.Database.Filename = "" Then Throw New InvalidOperationException("The drawing is untitled: it cannot be saved on closing")
                Doc.Database.SaveAs(Doc.Database.Filename)
                Host.Write(vbLf & "Saved " & Doc.Database.Filename)
            End If
            Host.Documents.Close(Doc)
            App.Opened.RemoveAll(Function(d) d.Doc Is Doc)
            Host.Write(vbLf & "Closed " & Name)
        End Sub
    End Class

    ''' <summary>The host's options: Files.SupportPath is the ";"-separated list of folders searched for support files.</summary>
    Public Class HostPreferences
        Public ReadOnly Property Files As New HostPreferencesFiles()
    End Class
    Public Class HostPreferencesFiles
        Public Property SupportPath As String = String.Join(";", AppDomain.CurrentDomain.BaseDirectory.TrimEnd(IO.Path.DirectorySeparatorChar),
                                                            CStr(Host.GetVariable("ROAMABLEROOTPREFIX")))
    End Class
End Namespace
