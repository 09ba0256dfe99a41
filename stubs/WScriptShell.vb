' Stand-in for the Windows Script Host shell object (WScript.Shell): a plain replacement for a program
' these machines lack; only RegRead, which the project calls. It reads Mono's registry through
' Microsoft.Win32.Registry.
Imports System.Runtime.InteropServices
Imports Microsoft.Win32

Namespace Stubs.WScript

    <ComVisible(True), ProgId("WScript.Shell")>
    Public Class Shell

        ' Name is "HIVE\key\...\value", or "HIVE\key\...\" for the key's default value. Like WSH, a
        ' missing key or value throws.
        Public Function RegRead(Name As String) As Object
            Dim parts = Name.Split("\"c)
            Dim hive As RegistryKey
            Select Case parts(0).ToUpperInvariant()
                Case "HKEY_CLASSES_ROOT", "HKCR" : hive = Registry.ClassesRoot
                Case "HKEY_CURRENT_USER", "HKCU" : hive = Registry.CurrentUser
                Case "HKEY_LOCAL_MACHINE", "HKLM" : hive = Registry.LocalMachine
                Case "HKEY_USERS" : hive = Registry.Users
                Case "HKEY_CURRENT_CONFIG" : hive = Registry.CurrentConfig
                Case Else : Throw New ArgumentException("Invalid root in registry key """ & Name & """.")
            End Select
            Dim value As Object = Nothing
            If parts.Length >= 2 Then
                Using key = hive.OpenSubKey(String.Join("\", parts, 1, parts.Length - 2))
                    If key IsNot Nothing Then value = key.GetValue(parts(parts.Length - 1))
                End Using
            End If
            If value Is Nothing Then Throw New COMException("Unable to open registry key """ & Name & """ for reading.")
            Return value
        End Function

    End Class

End Namespace
