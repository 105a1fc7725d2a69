' Stand-in for what a user does in the CAD host's dialogs (a plain replacement, not the host): while
' a modal form is open (ShowModalDialog, a message box, any ShowDialog), a timer on the main thread
' takes the typed lines and runs them as dialog words on the topmost open dialog:
'   DIALOG                     prints its caption and its controls
'   SET <control> <value>      text of a TextBox or ComboBox (which selects the matching item),
'                              CheckBox/RadioButton 1 or 0, NumericUpDown value, a folder tree
'                              (Mono's folder dialog) the folder's path
'   CLICK <control>            a button, check box, radio button or tool strip item, by name or text
'                              (a message box's buttons by their text: OK, Yes, No, Cancel)
'   PICK <control> <index|text> selects a row or item of a DataGridView, ListView, ListBox,
'                              ComboBox or TreeView
'   ESC                        the Esc key: the form's CancelButton, else closes it as Cancel
'   SHOT <file.png>            a picture of the dialog
' SET and CLICK give the control the focus first, so the control left is validated (its Validating runs).
' Mono's file and folder dialogs leave their controls unnamed: they take the names of the dialog's
' fields (fileNameComboBox, openSaveButton, folderBrowserTreeView, okButton ...).
' Host words (WORD ..., SAVE, a system variable) work there too. When the input ends, open dialogs
' are closed as Cancel so that the host can end.
Imports System.Reflection

Namespace CadHost
    Friend Module Dialogs
        Private ReadOnly Announced As New List(Of Form)
        Private ReadOnly Busy As New List(Of Form)
        Private ReadOnly Inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture

        ''' <summary>Starts a timer; a timer does not tick while its own tick runs, so a word that opens a dialog starts another one for it.</summary>
        Friend Function Start() As Timer
            Dim ticker As New Timer With {.Interval = 50}
            AddHandler ticker.Tick, AddressOf Tick
            ticker.Start()
            Return ticker
        End Function

        ''' <summary>The open modal form shown last.</summary>
        Private Function TopDialog() As Form
            For i As Integer = System.Windows.Forms.Application.OpenForms.Count - 1 To 0 Step -1
                Dim f = System.Windows.Forms.Application.OpenForms(i)
                If f.Modal AndAlso f.Visible Then Return f
            Next
            Return Nothing
        End Function

        ''' <summary>Runs one typed line on the topmost dialog; a dialog already running a word waits until a new one opens above it.</summary>
        Private Sub Tick(sender As Object, e As EventArgs)
            Dim f = TopDialog()
            If f Is Nothing OrElse Busy.Contains(f) Then Return
            Announced.RemoveAll(Function(x) x.IsDisposed OrElse Not x.Visible)
            If Not Announced.Contains(f) Then
                Announced.Add(f)
                ' Mono's finalizer of a closed dialog lays out its owner, which fails once the host is ending.
                GC.SuppressFinalize(f)
                NameFromOwner(f)
                Host.Write(vbLf & "Dialog: " & f.Text)
            End If
            Dim line As String = Nothing
            If Not Host.TryReadLine(line, vbLf & "Dialog> ") Then
                If Host.InputEnded Then CloseAsCancel(f)
                Return
            End If
            If line = "" Then Return
            Busy.Add(f)
            Dim spare = Start()
            Try
                RunWord(f, line)
            Catch ex As Exception
                Host.Write(vbLf & "Dialog word failed: " & ex.Message)
            Finally
                spare.Dispose()
                Busy.Remove(f)
            End Try
        End Sub

        ''' <summary>Names a common dialog's unnamed controls after the fields of the dialog that holds them.</summary>
        Private Sub NameFromOwner(f As Form)
            Dim owner = f.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(f)
            Dim t = owner?.GetType()
            Do While t IsNot Nothing
                For Each fld In t.GetFields(BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.DeclaredOnly)
                    Dim c = TryCast(fld.GetValue(owner), Control)
                    If c IsNot Nothing AndAlso c.Name = "" Then c.Name = fld.Name
                Next
                t = t.BaseType
            Loop
        End Sub

        Private Sub CloseAsCancel(f As Form)
            f.DialogResult = DialogResult.Cancel
            If f.Visible Then f.Close()
        End Sub

        Private Sub RunWord(f As Form, line As String)
            Dim word = line.Split({" "c}, 3, StringSplitOptions.RemoveEmptyEntries)
            Dim arg = If(word.Length > 2, word(2), "")
            Select Case word(0).ToUpperInvariant()
                Case "DIALOG"
                    Host.Write(vbLf & "Dialog: " & f.Text & " (" & f.GetType().Name & ")")
                    ' Mono's message box is a form that draws its text itself.
                    Dim text = If(f.GetType().Name <> "MessageBoxForm", Nothing, TryCast(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(f), String))
                    If text IsNot Nothing Then Host.Write(vbLf & "  message: " & text.Replace(vbCrLf, vbLf).Replace(vbLf, vbLf & "           "))
                    For Each c As Control In f.Controls
                        Describe(c, "  ")
                    Next
                Case "ESC", ChrW(27)
                    If f.CancelButton IsNot Nothing Then f.CancelButton.PerformClick() Else CloseAsCancel(f)
                Case "SHOT"
                    ' The dialog is painted before the screen is copied.
                    f.Refresh()
                    System.Windows.Forms.Application.DoEvents()
                    Dim area = f.RectangleToScreen(f.ClientRectangle)
                    Using bmp As New Bitmap(area.Width, area.Height), g = Graphics.FromImage(bmp)
                        g.CopyFromScreen(area.Location, Point.Empty, area.Size)
                        bmp.Save(IO.Path.GetFullPath(line.Substring(4).Trim()), Imaging.ImageFormat.Png)
                    End Using
                Case "SET", "CLICK", "PICK"
                    If word.Length < 2 Then Host.Write(vbLf & word(0).ToUpperInvariant() & " needs a control") : Return
                    Dim c As Object = Find(f, word(1))
                    If c Is Nothing Then Host.Write(vbLf & "No control " & word(1)) : Return
                    If Not IsEnabled(c) Then Host.Write(vbLf & word(1) & " is disabled") : Return
                    ' Typing into a control or clicking it gives it the focus: the control left is validated, as on Windows.
                    If TypeOf c Is Control AndAlso word(0).ToUpperInvariant() <> "PICK" Then DirectCast(c, Control).Focus()
                    Select Case word(0).ToUpperInvariant()
                        Case "SET" : SetValue(c, arg)
                        Case "CLICK" : Click(c)
                        Case Else : Pick(c, arg)
                    End Select
                Case Else
                    If Not Host.RunHostWord(line) Then Host.Write(vbLf & "Unknown dialog word " & word(0))
            End Select
        End Sub

        Private Function IsEnabled(c As Object) As Boolean
            Return If(TypeOf c Is Control, DirectCast(c, Control).Enabled, DirectCast(c, ToolStripItem).Enabled)
        End Function

        ''' <summary>A control or tool strip item by its name, else by its text (without the &amp; of its access key).</summary>
        Private Function Find(f As Form, key As String) As Object
            Dim all = Flatten(Of Object)(f.Controls, AddressOf Inside)
            Return If(all.FirstOrDefault(Function(o) String.Equals(NameOfItem(o), key, StringComparison.OrdinalIgnoreCase)),
                      all.FirstOrDefault(Function(o) String.Equals(TextOf(o).Replace("&", ""), key, StringComparison.OrdinalIgnoreCase)))
        End Function
        ''' <summary>What a control, tool strip or drop-down item holds.</summary>
        Private Function Inside(o As Object) As IEnumerable
            If TypeOf o Is ToolStrip Then Return DirectCast(o, ToolStrip).Items
            If TypeOf o Is Control Then Return DirectCast(o, Control).Controls
            Return TryCast(o, ToolStripDropDownItem)?.DropDownItems
        End Function
        ''' <summary>Each item followed by all that it holds, depth first (tree nodes in the order a user sees them expanded).</summary>
        Private Function Flatten(Of T)(items As IEnumerable, inner As Func(Of T, IEnumerable)) As List(Of T)
            Dim all As New List(Of T)
            For Each item As T In items
                all.Add(item)
                Dim held = inner(item)
                If held IsNot Nothing Then all.AddRange(Flatten(held, inner))
            Next
            Return all
        End Function
        Private Function NameOfItem(o As Object) As String
            Return If(TypeOf o Is Control, DirectCast(o, Control).Name, DirectCast(o, ToolStripItem).Name)
        End Function
        Private Function TextOf(o As Object) As String
            Return If(If(TypeOf o Is Control, DirectCast(o, Control).Text, DirectCast(o, ToolStripItem).Text), "")
        End Function

        Private Sub SetValue(c As Object, value As String)
            If TypeOf c Is CheckBox Then
                DirectCast(c, CheckBox).Checked = IsOn(value)
            ElseIf TypeOf c Is RadioButton Then
                DirectCast(c, RadioButton).Checked = IsOn(value)
            ElseIf TypeOf c Is NumericUpDown Then
                DirectCast(c, NumericUpDown).Value = Decimal.Parse(value, Inv)
            ElseIf TypeOf c Is ComboBox Then
                Dim cb = DirectCast(c, ComboBox)
                Dim i = cb.FindStringExact(value)
                If i >= 0 Then
                    cb.SelectedIndex = i
                ElseIf cb.DropDownStyle = ComboBoxStyle.DropDownList Then
                    Host.Write(vbLf & "No item " & value & " in " & cb.Name)
                Else
                    cb.Text = value
                End If
            ElseIf c.GetType().Name = "FolderBrowserTreeView" Then
                DirectCast(c.GetType().GetField("parentDialog", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(c), FolderBrowserDialog).SelectedPath = value
            ElseIf TypeOf c Is Control Then
                DirectCast(c, Control).Text = value
            Else
                Host.Write(vbLf & "Cannot SET " & NameOfItem(c))
            End If
        End Sub
        Private Function IsOn(value As String) As Boolean
            Return value = "1" OrElse value.Equals("true", StringComparison.OrdinalIgnoreCase)
        End Function

        Private Sub Click(c As Object)
            If TypeOf c Is ToolStripItem Then
                DirectCast(c, ToolStripItem).PerformClick()
            ElseIf TypeOf c Is IButtonControl Then
                DirectCast(c, IButtonControl).PerformClick()
            ElseIf TypeOf c Is RadioButton Then
                DirectCast(c, RadioButton).PerformClick()
            Else
                ' What a mouse click does on any other control (a check box toggles itself in its OnClick).
                GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
            End If
        End Sub

        ''' <summary>Selects a row or item by its index or by its text (any cell of a grid row, any sub-item of a list row).</summary>
        Private Sub Pick(c As Object, key As String)
            Dim index As Integer
            Dim byIndex = Integer.TryParse(key, Globalization.NumberStyles.Integer, Inv, index)
            Dim same = Function(t As Object) String.Equals(Convert.ToString(t, Inv), key, StringComparison.OrdinalIgnoreCase)
            If TypeOf c Is DataGridView Then
                Dim g = DirectCast(c, DataGridView)
                If Not byIndex Then index = g.Rows.Cast(Of DataGridViewRow)().ToList().FindIndex(Function(r) r.Cells.Cast(Of DataGridViewCell)().Any(Function(x) same(x.Value)))
                If index < 0 OrElse index >= g.Rows.Count Then Host.Write(vbLf & "No row " & key & " in " & g.Name) : Return
                Dim cell = g.Rows(index).Cells.Cast(Of DataGridViewCell)().FirstOrDefault(Function(x) x.Visible)
                If cell IsNot Nothing Then g.CurrentCell = cell
                g.ClearSelection()
                g.Rows(index).Selected = True
            ElseIf TypeOf c Is ListView Then
                Dim lv = DirectCast(c, ListView)
                If Not byIndex Then index = lv.Items.Cast(Of ListViewItem)().ToList().FindIndex(Function(it) it.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Any(Function(s) same(s.Text)))
                If index < 0 OrElse index >= lv.Items.Count Then Host.Write(vbLf & "No item " & key & " in " & lv.Name) : Return
                lv.SelectedItems.Clear()
                lv.Items(index).Selected = True
                lv.Items(index).Focused = True
            ElseIf TypeOf c Is ListBox OrElse TypeOf c Is ComboBox Then
                Dim lc = DirectCast(c, ListControl)
                Dim items = If(TypeOf c Is ListBox, DirectCast(c, ListBox).Items.Cast(Of Object)(), DirectCast(c, ComboBox).Items.Cast(Of Object)()).ToList()
                If Not byIndex Then index = items.FindIndex(Function(it) same(lc.GetItemText(it)))
                If index < 0 OrElse index >= items.Count Then Host.Write(vbLf & "No item " & key & " in " & lc.Name) : Return
                If TypeOf c Is ListBox AndAlso DirectCast(c, ListBox).SelectionMode <> SelectionMode.One Then DirectCast(c, ListBox).ClearSelected()
                lc.SelectedIndex = index
            ElseIf TypeOf c Is TreeView Then
                Dim nodes = Flatten(Of TreeNode)(DirectCast(c, TreeView).Nodes, Function(x) x.Nodes)
                If Not byIndex Then index = nodes.FindIndex(Function(n) same(n.Text))
                If index < 0 OrElse index >= nodes.Count Then Host.Write(vbLf & "No node " & key & " in " & DirectCast(c, TreeView).Name) : Return
                DirectCast(c, TreeView).SelectedNode = nodes(index)
            Else
                Host.Write(vbLf & "Cannot PICK in " & NameOfItem(c))
            End If
        End Sub
        ''' <summary>Prints a control (name, type, state) and what it holds, then its children one level deeper.</summary>
        Private Sub Describe(c As Control, indent As String)
            Dim s As New Text.StringBuilder(vbLf & indent & If(c.Name = "", "-", c.Name) & " " & c.GetType().Name)
            If TypeOf c Is CheckBox Then
                s.Append(" """ & c.Text & """ checked=" & If(DirectCast(c, CheckBox).Checked, 1, 0))
            ElseIf TypeOf c Is RadioButton Then
                s.Append(" """ & c.Text & """ checked=" & If(DirectCast(c, RadioButton).Checked, 1, 0))
            ElseIf TypeOf c Is NumericUpDown Then
                s.Append(" value=" & DirectCast(c, NumericUpDown).Value.ToString(Inv))
            ElseIf TypeOf c Is ComboBox Then
                s.Append(" """ & c.Text & """ selected=" & DirectCast(c, ComboBox).SelectedIndex)
            ElseIf Not (TypeOf c Is ListControl OrElse TypeOf c Is DataGridView OrElse TypeOf c Is ListView OrElse TypeOf c Is TreeView OrElse
                        TypeOf c Is ToolStrip OrElse c.Controls.Count > 0 AndAlso c.Text = "") Then
                s.Append(" """ & c.Text & """")
            End If
            If Not c.Enabled Then s.Append(" disabled")
            If Not c.Visible Then s.Append(" hidden")
            Dim inner = indent & "    "
            If TypeOf c Is DataGridView Then
                Dim g = DirectCast(c, DataGridView)
                s.Append(vbLf & inner & String.Join(vbTab, g.Columns.Cast(Of DataGridViewColumn)().Select(Function(col) col.HeaderText)))
                For Each r As DataGridViewRow In g.Rows
                    If r.IsNewRow Then Continue For
                    s.Append(vbLf & inner & If(r.Selected, "* ", "") & String.Join(vbTab, r.Cells.Cast(Of DataGridViewCell)().Select(Function(x) Convert.ToString(x.FormattedValue, Inv))))
                Next
            ElseIf TypeOf c Is ListView Then
                For Each it As ListViewItem In DirectCast(c, ListView).Items
                    s.Append(vbLf & inner & If(it.Selected, "* ", "") & If(it.Checked, "[x] ", "") & String.Join(vbTab, it.SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(x) x.Text)))
                Next
            ElseIf TypeOf c Is ListBox OrElse TypeOf c Is ComboBox Then
                Dim lc = DirectCast(c, ListControl)
                Dim items = If(TypeOf c Is ListBox, DirectCast(c, ListBox).Items, DirectCast(c, ComboBox).Items)
                Dim checks = TryCast(c, CheckedListBox)
                For i As Integer = 0 To items.Count - 1
                    Dim mark = If(TypeOf c Is ListBox AndAlso DirectCast(c, ListBox).GetSelected(i), "* ", "") & If(checks IsNot Nothing AndAlso checks.GetItemChecked(i), "[x] ", If(checks IsNot Nothing, "[ ] ", ""))
                    s.Append(vbLf & inner & mark & lc.GetItemText(items(i)))
                Next
            ElseIf TypeOf c Is TreeView Then
                For Each n In Flatten(Of TreeNode)(DirectCast(c, TreeView).Nodes, Function(x) x.Nodes)
                    s.Append(vbLf & inner & New String(" "c, 2 * n.Level) & If(n.IsSelected, "* ", "") & n.Text)
                Next
            ElseIf TypeOf c Is ToolStrip Then
                For Each it In Flatten(Of ToolStripItem)(DirectCast(c, ToolStrip).Items, Function(x) TryCast(x, ToolStripDropDownItem)?.DropDownItems)
                    s.Append(vbLf & inner & If(it.Name = "", "-", it.Name) & " " & it.GetType().Name & " """ & it.Text & """" & If(it.Enabled, "", " disabled"))
                Next
            End If
            Host.Write(s.ToString())
            If TypeOf c Is DataGridView OrElse TypeOf c Is NumericUpDown OrElse TypeOf c Is ToolStrip Then Return
            For Each child As Control In c.Controls
                Describe(child, inner)
            Next
        End Sub
    End Module
End Namespace
