' Stand-in for what the Windows host program gets from Windows and Mono does not give (a plain
' replacement, applied with Lib.Harmony when the host starts; nothing in the parts changes for it):
' - registry value names are found whatever their case, as on Windows;
' - a RichTextBox's RTF starts its colour table with the automatic colour (";"), as RichEdit does.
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
        End Sub

        ''' <summary>Looks a value up by the name it was stored under, ignoring case.</summary>
        Private Sub ValueNameAnyCase(__instance As Microsoft.Win32.RegistryKey, ByRef __0 As String)
            Dim asked = __0
            Dim stored = __instance.GetValueNames().FirstOrDefault(Function(n) String.Equals(n, asked, StringComparison.OrdinalIgnoreCase))
            If stored IsNot Nothing Then __0 = stored
        End Sub

        ''' <summary>Puts the automatic colour first in the colour table and renumbers the \cf codes.</summary>
        Private Sub AutomaticColour(ByRef __result As String)
            If __result Is Nothing OrElse Not __result.Contains("{\colortbl") OrElse __result.Contains("{\colortbl ;") OrElse __result.Contains("{\colortbl;") Then Return
            __result = Text.RegularExpressions.Regex.Replace(__result.Replace("{\colortbl ", "{\colortbl ;").Replace("{\colortbl\", "{\colortbl ;\"),
                                                           "\\cf(\d+)", Function(m) "\cf" & (CInt(m.Groups(1).Value) + 1))
        End Sub
    End Module
End Namespace
