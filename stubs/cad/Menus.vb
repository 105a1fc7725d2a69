' Stand-in for the CAD host's menus (a plain replacement, not the host). A menu file (whatever its
' extension, e.g. wd2cad.cuix) is read as plain XML: one menu group and its pull-down menus, each
' item a label and the command it runs:
'   <MenuGroup Name="WD2CAD">
'     <Menu Name="Word2CAD">
'       <Item Label="Create Link..." Command="WD2CADCN" />
'       <Item Label="Link Manager..." Command="WD2CADMG" />
'     </Menu>
'   </MenuGroup>
' IntelliCAD loads a group with LoadPartialMenu (its menus go on the menu bar), AutoCAD with
' MenuGroups.Load (then each menu's InsertInMenuBar). Loading, unloading and the menu bar are printed.
Namespace CadHost
    ''' <summary>The loaded menu groups (AutoCAD's MenuGroups collection, late bound).</summary>
    Public Class MenuGroups
        Implements IEnumerable
        Friend Shared ReadOnly Loaded As New MenuGroups()
        Friend Shared ReadOnly Bar As New List(Of PopupMenu)
        Friend ReadOnly Groups As New List(Of MenuGroup)
        Private Sub New()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Groups.ToList().GetEnumerator()
        End Function
        Friend Function Find(name As String) As MenuGroup
            Return Groups.FirstOrDefault(Function(g) g.Name.Equals(name, StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>Reads a menu file and loads its group; a group of that name already loaded stays as it is.</summary>
        Public Function Load(menuFileName As String, Optional baseMenu As Object = Nothing) As MenuGroup
            Dim root = XDocument.Parse(IO.File.ReadAllText(menuFileName)).Root
            If root.Name.LocalName <> "MenuGroup" OrElse CStr(root.Attribute("Name")) = "" Then Throw New InvalidOperationException("Not a menu file: " & menuFileName)
            Dim old = Find(CStr(root.Attribute("Name")))
            If old IsNot Nothing Then
                Host.Write(vbLf & "Menu group " & old.Name & " is already loaded.")
                Return old
            End If
            Dim group As New MenuGroup(CStr(root.Attribute("Name")))
            For Each m In root.Elements("Menu")
                group.Menus.Add(New PopupMenu(group, CStr(m.Attribute("Name")),
                    m.Elements("Item").Select(Function(i) New KeyValuePair(Of String, String)(CStr(i.Attribute("Label")), CStr(i.Attribute("Command")))).ToList()))
            Next
            Groups.Add(group)
            Host.Write(vbLf & "Menu group " & group.Name & " loaded from " & menuFileName & ": " & String.Join(", ", group.Menus.Select(Function(m) m.Name)))
            Return group
        End Function
    End Class

    Public Class MenuGroup
        Public ReadOnly Property Name As String
        Public ReadOnly Property Menus As New List(Of PopupMenu)
        Friend Sub New(name As String)
            Me.Name = name
        End Sub
        Public Sub Unload()
            MenuGroups.Bar.RemoveAll(Function(m) m.Group Is Me)
            MenuGroups.Loaded.Groups.Remove(Me)
            Host.Write(vbLf & "Menu group " & Name & " unloaded.")
        End Sub
    End Class

    ''' <summary>A pull-down menu: its items are pairs of label and command.</summary>
    Public Class PopupMenu
        Public ReadOnly Property Name As String
        Friend ReadOnly Group As MenuGroup
        Friend ReadOnly Items As List(Of KeyValuePair(Of String, String))
        Friend Sub New(group As MenuGroup, name As String, items As List(Of KeyValuePair(Of String, String)))
            Me.Group = group : Me.Name = name : Me.Items = items
        End Sub
        ''' <summary>Puts the menu on the menu bar at a position (past the end: last).</summary>
        Public Sub InsertInMenuBar(index As Object)
            If MenuGroups.Bar.Contains(Me) Then Return
            MenuGroups.Bar.Insert(Math.Min(Math.Max(CInt(index), 0), MenuGroups.Bar.Count), Me)
            Host.Write(vbLf & "Menu " & Name & " on the menu bar: " & String.Join(", ", Items.Select(Function(i) i.Key & " (" & i.Value & ")")))
        End Sub
    End Class
End Namespace
