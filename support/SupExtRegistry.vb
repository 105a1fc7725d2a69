' Settings kept per application and section in the current user's registry, under
' HKCU\Software\<AppKey>\<Section> (Mono keeps a registry of its own).
Imports Microsoft.Win32

Public Module SupExtRegistry

    ''' <summary>
    ''' The setting ValNam, in the type of DefVal; DefVal itself when the setting is missing or
    ''' cannot be read as that type.
    ''' </summary>
    Public Function RegGetValue(ByVal AppKey As String, ByVal Section As String, ByVal ValNam As String, ByVal DefVal As Object) As Object
        Using RegKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\" & AppKey & "\" & Section)
            Dim RegVal As Object = If(RegKey Is Nothing, Nothing, RegKey.GetValue(ValNam))
            If RegVal Is Nothing Then Return DefVal
            If DefVal Is Nothing Then Return RegVal
            Try
                Return Convert.ChangeType(RegVal, DefVal.GetType, Globalization.CultureInfo.InvariantCulture)
            Catch eX As FormatException
                Return DefVal
            End Try
        End Using
    End Function

    ''' <summary>Stores the setting ValNam: numbers as numbers, anything else as its text.</summary>
    Public Sub RegPutValue(ByVal AppKey As String, ByVal Section As String, ByVal ValNam As String, ByVal Value As Object)
        Using RegKey As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\" & AppKey & "\" & Section)
            If TypeOf Value Is Integer Then
                RegKey.SetValue(ValNam, Value, RegistryValueKind.DWord)
            Else
                RegKey.SetValue(ValNam, Convert.ToString(Value, Globalization.CultureInfo.InvariantCulture), RegistryValueKind.String)
            End If
        End Using
    End Sub

End Module
