' Stand-in for the CAD host program itself (a plain replacement, not the host): it opens a drawing,
' loads the plug-in as the host would and reads typed lines, answering prompts from the same input.
'   mono <flavour>.exe <plug-in dll> [drawing]
' A line is a plug-in command (any case), or one of the host's words: OPEN <file>, SAVE [<file>],
' QUIT, or a system variable's name, which prints its value.
' Input: a thread reads standard input into a queue; the command loop and every prompt take their
' lines from it, waiting; while a modal form is open, Dialogs takes them and runs them as dialog
' words. Commands, forms and prompts all run on the main thread.
Imports System.Reflection

Namespace CadHost
    Public Module Host
        ' The flavour, its version variables and the ProgId of its COM application object.
#If ACAD Then
        Friend Const Flavour As String = "acad", AcadVer As String = "24.1s (LMS Tech)", ComProgId As String = "AutoCAD.Application"
#ElseIf ICAD Then
        Friend Const Flavour As String = "icad", AcadVer As String = "24.1", IcadVer As String = "10.1.6.0", ComProgId As String = "ICAD.Application"
#Else
        Friend Const Flavour As String = "bcad", AcadVer As String = "24.0 BricsCAD", ComProgId As String = "BricscadApp.AcadApplication"
#End If
        Private ReadOnly Lines As New Concurrent.BlockingCollection(Of String)
        Friend ReadOnly Documents As New DocumentCollection()
        Friend ReadOnly Commands As New Dictionary(Of String, MethodInfo)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly Variables As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase) From {
            {"MODEMACRO", ""},
            {"ROAMABLEROOTPREFIX", IO.Path.Combine(IO.Path.GetTempPath(), Flavour & "-roaming")},
            {"ACADVER", AcadVer},
            {"COLORTHEME", CShort(1)},
            {"VIEWCTR", New Point3d(0, 0, 0)},
            {"VIEWSIZE", 10.0}
        }
        Private ReadOnly ReadOnlyVariables As String() = {"DWGNAME", "DWGPREFIX", "DWGTITLED", "ACADVER", "ICADVER"}
        Private ReadOnly CommandObjects As New Dictionary(Of Type, Object)

        Friend ReadOnly Property ActiveDatabase As Database
            Get
                Return Documents.MdiActiveDocument?.Database
            End Get
        End Property
        Friend ReadOnly Property UntitledName As String
            Get
                Return "Drawing1.dwg"
            End Get
        End Property

        ''' <summary>The main window's caption: the product and the active drawing's name.</summary>
        Friend ReadOnly Property MainCaption As String
            Get
                Return Flavour.ToUpperInvariant() & " - [" & IO.Path.GetFileName(If(Documents.MdiActiveDocument?.Name, UntitledName)) & "]"
            End Get
        End Property

        ''' <summary>Forms need a display (run the host under xvfb-run); without one no dialog can open.</summary>
        Friend ReadOnly Property HasDisplay As Boolean
            Get
                Return Environment.OSVersion.Platform <> PlatformID.Unix OrElse Environment.GetEnvironmentVariable("DISPLAY") <> ""
            End Get
        End Property

        ''' <summary>Where the main window is: the stand-in shows none, it is taken to fill the screen.</summary>
        Friend ReadOnly Property MainBounds As Rectangle
            Get
                Return If(HasDisplay, Screen.PrimaryScreen.WorkingArea, New Rectangle(0, 0, 1280, 1024))
            End Get
        End Property

        Friend Sub Write(text As String)
            Console.Write(text)
        End Sub

        ''' <summary>Shows a prompt and reads the typed answer; Nothing when the input has ended.</summary>
        Friend Function Prompt(message As String) As String
            Write(vbLf & If(message, "").TrimStart(ControlChars.Cr, ControlChars.Lf).TrimEnd() & " ")
            Return ReadLine()
        End Function

        ''' <summary>The next typed line, trimmed (and echoed when the input is not a terminal); waits for it; Nothing once the input has ended.</summary>
        Friend Function ReadLine() As String
            Dim text As String = Nothing
            If Not Lines.TryTake(text, Threading.Timeout.Infinite) Then Return Nothing
            Return Echo(text)
        End Function
        ''' <summary>The next typed line if one is there, without waiting; the echo starts with prompt.</summary>
        Friend Function TryReadLine(ByRef text As String, prompt As String) As Boolean
            If Not Lines.TryTake(text) Then Return False
            text = Echo(text, prompt)
            Return True
        End Function
        Friend ReadOnly Property InputEnded As Boolean
            Get
                Return Lines.IsCompleted
            End Get
        End Property
        Private Function Echo(text As String, Optional prompt As String = "") As String
            If Console.IsInputRedirected Then Write(prompt & text & vbLf)
            Return text.Trim()
        End Function
        Private Sub StartInput()
            Dim reader As New Threading.Thread(
                Sub()
                    Do
                        Dim text = Console.In.ReadLine()
                        If text Is Nothing Then Exit Do
                        Lines.Add(text)
                    Loop
                    Lines.CompleteAdding()
                End Sub) With {.IsBackground = True}
            reader.Start()
        End Sub

        Friend Function GetVariable(name As String) As Object
            Dim doc = Documents.MdiActiveDocument
            Select Case name.ToUpperInvariant()
                Case "DWGNAME" : Return IO.Path.GetFileName(doc.Name)
                Case "DWGPREFIX" : Return If(doc.IsNamedDrawing, IO.Path.GetDirectoryName(doc.Name) & IO.Path.DirectorySeparatorChar, Environment.CurrentDirectory & IO.Path.DirectorySeparatorChar)
                Case "DWGTITLED" : Return CShort(If(doc.IsNamedDrawing, 1, 0))
#If ICAD Then
                Case "ICADVER" : Return IcadVer
#End If
            End Select
            Dim value As Object = Nothing
            If Not Variables.TryGetValue(name, value) Then Throw New ArgumentException("eInvalidInput: unknown system variable " & name)
            Return value
        End Function
        Friend Sub SetVariable(name As String, value As Object)
            If ReadOnlyVariables.Contains(name.ToUpperInvariant()) Then Throw New ArgumentException("eInvalidInput: " & name & " is read-only")
            Variables(name) = value
            ' MODEMACRO is the text of the status bar, which is this console.
            If name.Equals("MODEMACRO", StringComparison.OrdinalIgnoreCase) Then Write(vbLf & "[status] " & Convert.ToString(value, Globalization.CultureInfo.InvariantCulture))
        End Sub

        Public Function Main(args As String()) As Integer
            If args.Length < 1 Then
                Console.Error.WriteLine("usage: mono " & Flavour & ".exe <plug-in dll> [drawing]")
                Return 2
            End If
            ' A host program is not managed: the plug-in runs where no entry assembly exists, so that
            ' My.Application.Info describes the plug-in, not this program.
            If Reflection.Assembly.GetEntryAssembly() IsNot Nothing Then
                Dim cad = AppDomain.CreateDomain(Flavour, Nothing, AppDomain.CurrentDomain.SetupInformation)
                cad.SetData("args", args)
                cad.DoCallBack(AddressOf RunHost)
                AppDomain.Unload(cad)
            End If
            Return 0
        End Function

        Private Sub RunHost()
            Dim args = DirectCast(AppDomain.CurrentDomain.GetData("args"), String())
            ' The plug-in was built against this assembly: hand it this one, wherever it is asked for;
            ' what else the plug-in needs is found beside it.
            AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf ResolveAssembly
            StartInput()
            If HasDisplay Then Dialogs.Start()
            Patches.Apply()
            OfficeStandIn.OfficeHost.Start(Function() MainCaption)
            Documents.Open(If(args.Length > 1, IO.Path.GetFullPath(args(1)), Nothing))
            LoadPlugin(IO.Path.GetFullPath(args(0)))
            Do
                Write(vbLf & "Command: ")
                Dim line = ReadLine()
                If line Is Nothing Then Exit Do
                If line = "" OrElse Editor.IsEscape(line) Then Continue Do
                If Not RunLine(line) Then Exit Do
            Loop
        End Sub

        ''' <summary>Registers the plug-in's commands, then calls its IExtensionApplication.Initialize.</summary>
        Private Function ResolveAssembly(sender As Object, e As ResolveEventArgs) As Assembly
            Dim name = New AssemblyName(e.Name).Name
            If name = GetType(Host).Assembly.GetName().Name Then Return GetType(Host).Assembly
            Dim file = IO.Path.Combine(PluginFolder, name & ".dll")
            Return If(PluginFolder IsNot Nothing AndAlso IO.File.Exists(file), Assembly.LoadFrom(file), Nothing)
        End Function
        Private PluginFolder As String

        Friend Sub LoadPlugin(path As String)
            PluginFolder = IO.Path.GetDirectoryName(path)
            Dim asm = Assembly.LoadFrom(path)
            Dim starts As New List(Of Type)
            For Each t In asm.GetTypes()
                For Each m In t.GetMethods(BindingFlags.Public Or BindingFlags.Static Or BindingFlags.Instance)
                    For Each a As CommandMethodAttribute In m.GetCustomAttributes(GetType(CommandMethodAttribute), False)
                        Commands(a.GlobalName) = m
                    Next
                Next
                If GetType(IExtensionApplication).IsAssignableFrom(t) AndAlso Not t.IsAbstract Then starts.Add(t)
            Next
            For Each t In starts
                DirectCast(Activator.CreateInstance(t), IExtensionApplication).Initialize()
            Next
        End Sub

        ''' <summary>Runs one typed line at the command prompt; False ends the host.</summary>
        Friend Function RunLine(line As String) As Boolean
            Dim word = line.Split({" "c}, 2)
            Select Case word(0).ToUpperInvariant()
                Case "QUIT", "EXIT" : Return False
            End Select
            Dim cmd As MethodInfo = Nothing
            If Commands.TryGetValue(word(0), cmd) Then
                RunCommand(cmd)
            ElseIf Not RunHostWord(line) Then
                Write(vbLf & "Unknown command """ & word(0).ToUpperInvariant() & """.")
            End If
            Return True
        End Function

        ''' <summary>The words that also work while a dialog is open (Word's and Excel's, OPEN, SAVE, a system variable); False for any other line.</summary>
        Friend Function RunHostWord(line As String) As Boolean
            Dim word = line.Split({" "c}, 2)
            Dim rest = If(word.Length > 1, word(1).Trim(), "")
            If OfficeStandIn.OfficeHost.RunLine(line) Then Return True
            Select Case word(0).ToUpperInvariant()
                Case "OPEN"
                    Try
                        Documents.Open(IO.Path.GetFullPath(rest))
                    Catch ex As Exception When TypeOf ex Is IO.IOException OrElse TypeOf ex Is IO.InvalidDataException
                        Write(vbLf & "Cannot open " & rest & ": " & ex.Message)
                    End Try
                Case "SAVE"
                    Dim db = ActiveDatabase
                    If rest = "" AndAlso db.Filename = "" Then
                        Write(vbLf & "The drawing is untitled: SAVE <file>")
                    Else
                        db.SaveAs(If(rest = "", db.Filename, IO.Path.GetFullPath(rest)))
                        Write(vbLf & "Saved " & db.Filename)
                    End If
                Case Else
                    Try
                        Write(vbLf & Convert.ToString(GetVariable(word(0)), Globalization.CultureInfo.InvariantCulture))
                    Catch ex As ArgumentException
                        Return False
                    End Try
            End Select
            Return True
        End Function

        Private Sub RunCommand(cmd As MethodInfo)
            Try
                Dim target As Object = Nothing
                If Not cmd.IsStatic AndAlso Not CommandObjects.TryGetValue(cmd.DeclaringType, target) Then
                    target = Activator.CreateInstance(cmd.DeclaringType)
                    CommandObjects(cmd.DeclaringType) = target
                End If
                cmd.Invoke(target, Nothing)
            Catch ex As TargetInvocationException
                Write(vbLf & "Unhandled exception in command: " & ex.InnerException.Message)
                Console.Error.WriteLine(ex.InnerException.ToString())
            End Try
        End Sub
    End Module
End Namespace
