Imports System.Runtime.InteropServices
Imports Microsoft.Win32

''' <summary>
''' What CreateObject("WScript.Shell") makes: RegRead and RegWrite on a full registry path such
''' as "HKLM\SOFTWARE\Key\Value".
''' </summary>
<ProgId("WScript.Shell")>
Public Class WshShell
    ''' <summary>
    ''' Splits the path into a root, a key and a value name, then opens the key for reading. A key
    ''' or value that is not there throws ArgumentException rather than returning Nothing. For
    ''' example, "HKCU\Software\A\B" reads value "B" of key "Software\A" under the current user.
    ''' </summary>
    Public Function RegRead(ByVal name As String) As Object
        Dim key As String = Nothing, value As String = Nothing
        Using k As RegistryKey = Split(name, key, value).OpenSubKey(key)
            If k Is Nothing OrElse k.GetValue(value) Is Nothing Then Throw New ArgumentException("Invalid root in registry key """ & name & """.")
            Return k.GetValue(value)
        End Using
    End Function

    ''' <summary>
    ''' CreateSubKey opens the key path, making any missing part of it, and then SetValue writes the
    ''' value under the last name.
    ''' </summary>
    Public Sub RegWrite(ByVal name As String, ByVal value As Object)
        Dim key As String = Nothing, valuename As String = Nothing
        Using k As RegistryKey = Split(name, key, valuename).CreateSubKey(key)
            k.SetValue(valuename, value)
        End Using
    End Sub

    ''' <summary>
    ''' The root is the text before the first backslash, the key is the text between the first and
    ''' last backslash, and the value name is the text after the last one.
    ''' </summary>
    Private Shared Function Split(ByVal name As String, ByRef key As String, ByRef value As String) As RegistryKey
        Dim first As Integer = name.IndexOf("\"c)
        Dim last As Integer = name.LastIndexOf("\"c)
        key = name.Substring(first + 1, last - first - 1)
        value = name.Substring(last + 1)
        ' The comparison ignores case through ToUpper. HKLM, and any root not listed, falls to
        ' LocalMachine.
        Select Case name.Substring(0, first).ToUpper()
            Case "HKCU", "HKEY_CURRENT_USER" : Return Registry.CurrentUser
            Case "HKCR", "HKEY_CLASSES_ROOT" : Return Registry.ClassesRoot
            Case "HKU", "HKEY_USERS" : Return Registry.Users
            Case Else : Return Registry.LocalMachine
        End Select
    End Function
End Class
