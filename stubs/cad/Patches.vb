' Stand-in for what the Windows host program gets from Windows and Mono does not give (a plain
' replacement, applied with Lib.Harmony when the host starts; nothing in the parts changes for it):
' - registry value names are found whatever their case, as on Windows;
' - a RichTextBox's RTF starts its colour table with the automatic colour (";"), as RichEdit does;
' - Select(start, length) selects that stretch whatever was selected before (Mono's can come out empty
'   after an earlier selection, e.g. a last line after the line before it);
' - Process.Start of a document (a "\" path too) or an address opens it with its program (xdg-open, which
'   honours BROWSER), as Windows' shell does: Mono 6 no longer falls back to xdg-open itself;
' - an item added to a sorted ListBox leaves its selection be, with no SelectedIndexChanged, as Windows'
'   list box does (Mono clears the selection and selects again, raising the event twice);
' - a group box that sizes itself takes a child that fills it at that child's preferred size, as
'   Windows does (Mono takes the child's bounds and grows a line of text at every layout);
' - a form that sizes itself is at least its MinimumSize, as on Windows (Mono shrinks it to its padding
'   around a child that fills it);
' - an up-down control's edit box ends beside its spinner, as on Windows (Mono docks it under the spinner,
'   which hides a right-aligned value).
Imports HarmonyLib

Namespace CadHost
    Friend Module Patches
        Friend Sub Apply()
            Dim h As New Harmony("wd2cad.host")
            For Each m In GetType(Microsoft.Win32.RegistryKey).GetMethods().Where(Function(g) g.Name = "GetValue")
                h.Patch(m, New HarmonyMethod(GetType(Patches), NameOf(ValueNameAnyCase)))
            Next
            For Each name In {"SelectedRtf", "Rtf"}
                h.Patch(GetType(RichTextBox).GetProperty(name).GetGetMethod(), postfix:=New HarmonyMethod(GetType(Patches), NameOf(AutomaticColour)))
            Next
            h.Patch(GetType(TextBoxBase).GetMethod("Select", {GetType(Integer), GetType(Integer)}), New HarmonyMethod(GetType(Patches), NameOf(SelectFromNothing)))
            h.Patch(GetType(ListBox.ObjectCollection).GetMethod("Add", {GetType(Object)}), New HarmonyMethod(GetType(Patches), NameOf(ListAddStarts)), finalizer:=New HarmonyMethod(GetType(Patches), NameOf(ListAddEnds)))
            h.Patch(GetType(ListBox).GetMethod("OnSelectedIndexChanged", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance), New HarmonyMethod(GetType(Patches), NameOf(NotWhileAdding)))
            h.Patch(GetType(Process).GetMethod("StartWithShellExecuteEx", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance), finalizer:=New HarmonyMethod(GetType(Patches), NameOf(OpenWithItsProgram)))
            h.Patch(GetType(GroupBox).GetMethod("GetPreferredSizeCore", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance), New HarmonyMethod(GetType(Patches), NameOf(GroupBoxFitsItsContent)))
            h.Patch(GetType(ContainerControl).GetMethod("GetPreferredSizeCore", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance), postfix:=New HarmonyMethod(GetType(Patches), NameOf(FormKeepsItsMinimumSize)))
            h.Patch(GetType(UpDownBase).GetConstructor(Type.EmptyTypes), postfix:=New HarmonyMethod(GetType(Patches), NameOf(EditBoxBesideTheSpinner)))
        End Sub

        ''' <summary>A group box's preferred size from the preferred size of the child that fills it.</summary>
        Private Function GroupBoxFitsItsContent(__instance As GroupBox, ByRef __result As Size) As Boolean
            Dim fill = __instance.Controls.Cast(Of Control)().FirstOrDefault(Function(c) c.Dock = DockStyle.Fill)
            If fill Is Nothing Then Return True
            Dim pref = fill.GetPreferredSize(Size.Empty)
            __result = New Size(pref.Width + __instance.Padding.Horizontal, pref.Height + __instance.Padding.Vertical + __instance.Font.Height)
            Return False
        End Function

        ''' <summary>A form's preferred size, which Mono's auto-sized form takes, no smaller than its MinimumSize.</summary>
        Private Sub FormKeepsItsMinimumSize(__instance As ContainerControl, ByRef __result As Size)
            If Not TypeOf __instance Is Form Then Return
            __result = New Size(Math.Max(__result.Width, __instance.MinimumSize.Width), Math.Max(__result.Height, __instance.MinimumSize.Height))
        End Sub

        ''' <summary>Docks the edit box after the spinner (first in the child order), so that it fills what the spinner leaves.</summary>
        Private Sub EditBoxBesideTheSpinner(__instance As UpDownBase, ___txtView As TextBox)
            __instance.Controls.SetChildIndex(___txtView, 0)
        End Sub

        ''' <summary>Looks a value up by the name it was stored under, ignoring case.</summary>
        Private Sub ValueNameAnyCase(__instance As Microsoft.Win32.RegistryKey, ByRef __0 As String)
            Dim asked = __0
            Dim stored = __instance.GetValueNames().FirstOrDefault(Function(n) String.Equals(n, asked, StringComparison.OrdinalIgnoreCase))
            If stored IsNot Nothing Then __0 = stored
        End Sub

        ''' <summary>Drops the old selection first, which Mono's Select otherwise lets shorten the new one.</summary>
        Private Sub SelectFromNothing(__instance As TextBoxBase)
            __instance.SelectionLength = 0
        End Sub

        ''' <summary>How many ListBox Items.Add calls are under way.</summary>
        Private ListAdds As Integer
        Private Sub ListAddStarts()
            ListAdds += 1
        End Sub
        Private Function ListAddEnds(__exception As Exception) As Exception
            ListAdds -= 1
            Return __exception
        End Function
        ''' <summary>Raises a ListBox's SelectedIndexChanged only outside Items.Add.</summary>
        Private Function NotWhileAdding() As Boolean
            Return ListAdds = 0
        End Function

        ''' <summary>When shell execute could not run the file, hands an existing one or an address to xdg-open.</summary>
        Private Function OpenWithItsProgram(__exception As Exception, __0 As ProcessStartInfo) As Exception
            Dim target = If(__0.FileName.Contains("://"), __0.FileName, __0.FileName.Replace("\"c, "/"c))
            If __exception Is Nothing OrElse Not (target.Contains("://") OrElse IO.File.Exists(target)) Then Return __exception
            Process.Start(New ProcessStartInfo("xdg-open", """" & target & """") With {.UseShellExecute = False})
            Return Nothing
        End Function

        ''' <summary>Puts the automatic colour first in the colour table and renumbers the \cf codes.</summary>
        Private Sub AutomaticColour(ByRef __result As String)
            If __result Is Nothing OrElse Not __result.Contains("{\colortbl") OrElse __result.Contains("{\colortbl ;") OrElse __result.Contains("{\colortbl;") Then Return
            __result = Text.RegularExpressions.Regex.Replace(__result.Replace("{\colortbl ", "{\colortbl ;").Replace("{\colortbl\", "{\colortbl ;\"),
                                                           "\\cf(\d+)", Function(m) "\cf" & (CInt(m.Groups(1).Value) + 1))
        End Sub
    End Module
End Namespace
