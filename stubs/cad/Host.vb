' Stand-in for the CAD host program itself (a plain replacement, not the host): it opens a drawing,
' loads the plug-in as the host would and reads typed lines, answering prompts from the same input.
'   mono <flavour>.exe <plug-in dll> [drawing]
' A line is a plug-in command (any case), or one of the host's words: OPEN <file>, SAVE [<file>],
' QUIT, or a system variable's name, which prints its value.
Imports System.Reflection

Namespace CadHost
    Public Module Host
#If ACAD Then
        Friend Const Flavour As String = "acad"
#ElseIf ICAD Then
        Friend Const Flavour As String = "icad"
#Else
        Friend Const Flavour As String = "bcad"
#End If
        Friend Property Input As IO.TextReader = Console.In
        Friend ReadOnly Documents As New DocumentCollection()
        Friend ReadOnly Commands As New Dictionary(Of String, MethodInfo)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly Variables As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase) From {
            {"MODEMACRO", ""},
            {"ROAMABLEROOTPREFIX", IO.Path.Combine(IO.Path.GetTempPath(), Flavour & "-roaming")}
        }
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

        Friend Sub Write(text As String)
            Console.Write(text)
        End Sub

        ''' <summary>Shows a prompt and reads the typed answer; Nothing when the input has ended.</summary>
        Friend Function Prompt(message As String) As String
            Write(vbLf & If(message, "").TrimStart(ControlChars.Cr, ControlChars.Lf).TrimEnd() & " ")
            Dim text = Input.ReadLine()
            If text Is Nothing Then Return Nothing
            If Console.IsInputRedirected Then Write(text & vbLf)
            Return text.Trim()
        End Function

        Friend Function GetVariable(name As String) As Object
            Dim doc = Documents.MdiActiveDocument
            Select Case name.ToUpperInvariant()
                Case "DWGNAME" : Return IO.Path.GetFileName(doc.Name)
                Case "DWGPREFIX" : Return If(doc.IsNamedDrawing, IO.Path.GetDirectoryName(doc.Name) & IO.Path.DirectorySeparatorChar, Environment.CurrentDirectory & IO.Path.DirectorySeparatorChar)
                Case "DWGTITLED" : Return CShort(If(doc.IsNamedDrawing, 1, 0))
            End Select
            Dim value As Object = Nothing
            If Not Variables.TryGetValue(name, value) Then Throw New ArgumentException("eInvalidInput: unknown system variable " & name)
            Return value
        End Function
        Friend Sub SetVariable(name As String, value As Object)
            Select Case name.ToUpperInvariant()
                Case "DWGNAME", "DWGPREFIX", "DWGTITLED" : Throw New ArgumentException("eInvalidInput: " & name & " is read-only")
            End Select
            Variables(name) = value
        End Sub

        Public Function Main(args As String()) As Integer
            If args.Length < 1 Then
                Console.Error.WriteLine("usage: mono " & Flavour & ".exe <plug-in dll> [drawing]")
                Return 2
            End If
            ' The plug-in was built against this assembly: hand it this one, wherever it is asked for.
            AddHandler AppDomain.CurrentDomain.AssemblyResolve,
                Function(s, e) If(New AssemblyName(e.Name).Name = GetType(Host).Assembly.GetName().Name, GetType(Host).Assembly, Nothing)
            OfficeStandIn.OfficeHost.Start(Function() MainCaption)
            Documents.Open(If(args.Length > 1, IO.Path.GetFullPath(args(1)), Nothing))
            LoadPlugin(IO.Path.GetFullPath(args(0)))
            Do
                Write(vbLf & "Command: ")
                Dim line = Input.ReadLine()
                If line Is Nothing Then Exit Do
                line = line.Trim()
                If Console.IsInputRedirected Then Write(line & vbLf)
                If line = "" Then Continue Do
                If Not RunLine(line) Then Exit Do
            Loop
            Return 0
        End Function

        ''' <summary>Registers the plug-in's commands, then calls its IExtensionApplication.Initialize.</summary>
        Friend Sub LoadPlugin(path As String)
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

        ''' <summary>Runs one typed line; False ends the host.</summary>
        Friend Function RunLine(line As String) As Boolean
            Dim word = line.Split({" "c}, 2)
            Dim rest = If(word.Length > 1, word(1).Trim(), "")
            If OfficeStandIn.OfficeHost.RunLine(line) Then Return True
            Dim cmd As MethodInfo = Nothing
            If Commands.TryGetValue(word(0), cmd) Then
                RunCommand(cmd)
                Return True
            End If
            Select Case word(0).ToUpperInvariant()
                Case "QUIT", "EXIT"
                    Return False
                Case "OPEN"
                    Documents.Open(IO.Path.GetFullPath(rest))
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
                        Write(vbLf & "Unknown command """ & word(0).ToUpperInvariant() & """.")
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
