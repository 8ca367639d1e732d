' Reads, writes and deletes entries in install.ini, in the application's startup folder, through
' the Windows ANSI profile-string API. Each shared method builds that same path itself and passes
' section and key straight to kernel32, and the two delete methods work by passing Nothing for the
' value or key.
Option Strict On
Option Explicit On
Public Class INI

        Public Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal iniSection As String, ByVal iniKey As String, ByVal iniDefault As String, ByVal iniValue As String, ByVal iniBuffer As Int32, ByVal iniFilename As String) As Int32
        Public Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal iniSection As String, ByVal iniKey As String, ByVal iniValue As String, ByVal iniFilename As String) As Int32
        Public Shared Function Read(ByVal iniSection As String, ByVal iniKey As String) As String
            ' The 255-space buffer must match the size passed below, so longer values come back
            ' cut to 254 characters, leaving room for the terminating null.
            Dim sTmp As String = Space(255)
            Dim nChars As Int32, sDefault, sFilename As String, sBuffer As Int32
            sDefault = "ошибка INI"
            sBuffer = 255
            sFilename = Application.StartupPath & "\install.ini"
            nChars = GetPrivateProfileString(iniSection, iniKey, sDefault, sTmp, sBuffer, sFilename)
            ' nChars counts only the copied characters, so the substring drops the leftover
            ' padding; a missing key returns the default text.
            Return sTmp.Substring(0, nChars)
        End Function
        Public Shared Sub Write(ByVal iniSection As String, ByVal iniKey As String, ByVal iniValue As String)
            Dim sFilename As String
            sFilename = Application.StartupPath & "\install.ini"
            WritePrivateProfileString(iniSection, iniKey, iniValue, sFilename)
        End Sub
        Public Shared Sub DeleteValue(ByVal iniSection As String, ByVal iniKey As String)
            Dim sFilename As String
            Dim iniValue As String = Nothing
            sFilename = Application.StartupPath & "\install.ini"
            ' A null value removes only this key.
            WritePrivateProfileString(iniSection, iniKey, iniValue, sFilename)
        End Sub
        Public Shared Sub DeleteSection(ByVal iniSection As String)
            Dim sFilename As String
            Dim iniKey As String = Nothing
            Dim iniValue As String = Nothing
            sFilename = Application.StartupPath & "\install.ini"
            ' A null key removes the whole section with all its keys.
            WritePrivateProfileString(iniSection, iniKey, iniValue, sFilename)
        End Sub
End Class
