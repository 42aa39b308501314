' Wraps the Unicode Win32 private-profile calls to write and read INI entries by section and key.
' GetSettingIni is the plain read path: it calls GetIniString with an empty result, so any caught
' failure yields an empty string.
Imports System.Runtime.InteropServices
Public Class clsInifile

    Public Declare Unicode Function WritePrivateProfileString Lib "kernel32" Alias _
    "WritePrivateProfileStringW" (ByVal lpApplicationName As String, _
    ByVal lpKeyName As String, _
    ByVal lpString As String, ByVal lpFileName As String) As Int32

    Public Declare Unicode Function GetPrivateProfileString Lib "kernel32" Alias _
    "GetPrivateProfileStringW" (ByVal lpApplicationName As String, _
    ByVal lpKeyName As String, ByVal lpDefault As String, _
    ByVal lpReturnedString As String, ByVal nSize As Int32, _
    ByVal lpFileName As String) As Int32

    Public Shared Function SaveSettingIni(ByVal INIFILE As String, ByVal section As String, ByVal key As String, ByVal setting As String) As Boolean
        Dim statval As Boolean
        Try
            ' The API's return value is ignored, so True only means that the call raised no
            ' exception.
            WritePrivateProfileString(section, key, setting, INIFILE)
            statval = True
        Catch ex As Exception
            statval = False
        End Try

        SaveSettingIni = statval
    End Function

    Public Shared Sub GetIniString(ByVal INIFILE As String, ByVal section As String, ByVal setting As String, ByVal defval As String, ByRef entry As String)

        Try

            Dim st As String
            st = Space(1025)

            If setting <> "" Then
                GetPrivateProfileString(section, setting, defval, st, 1024, INIFILE)
                ' The value ends at the first null the API writes; a leading null means an empty
                ' value.
                If Mid(st, 1, 1) <> Chr(0) Then
                    entry = Mid(st, 1, InStr(st, Chr(0)) - 1)
                Else
                    entry = ""
                End If
            Else
                Dim i As Integer
                ' With a null key the API lists every key name of the section, each
                ' null-terminated, and returns the count without the final null, so keys A and BC
                ' give "A", null, "BC", null.
                i = GetPrivateProfileString(section, Nothing, defval, st, 1024, INIFILE)
                entry = Mid(st, 1, i)
            End If

        Catch ex As Exception
        End Try
    End Sub

    Public Shared Function GetSettingIni(ByVal file As String, ByVal section As String, ByVal inikey As String, ByVal defval As String) As String
        Dim entry As String = ""
        GetIniString(file, section, inikey, defval, entry)
        Return entry
    End Function

End Class
