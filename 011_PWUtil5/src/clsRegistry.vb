Imports Microsoft.Win32

''' <summary>
''' Shared helpers over registry keys. Failures come back as the default value, Nothing or False
''' instead of an exception, except in GetRegSubKeyNames. The *Ext methods always work under
''' HKEY_CURRENT_USER.
''' </summary>
Public Class clsRegistry

    ''' <summary> Allow action registry key check </summary>
    Public Const REG_READ_ALLOWED As Short = 0
    ''' <summary>
    ''' RegActionAllowed treats any action other than REG_WRITE_ALLOWED as a read check.
    ''' </summary>
    Public Const REG_WRITE_ALLOWED As Short = 1

    ''' <summary>
    ''' Liest ein Setting vom cuurentUser hKey. Der RegPath wird als MainSection interpretiert
    ''' </summary>
    ''' <param name="regpath">RegPath als MainSection</param>
    ''' <param name="Section">Section</param>
    ''' <param name="Key">Subkey</param>
    ''' <param name="defval">Defaultwert</param>
    ''' <remarks>Es wird der CurrentUser HKeyClassName verwendet!</remarks>
    Public Shared Function GetSettingExt(ByVal regpath As String, ByVal Section As String, ByVal Key As String, ByVal defval As String) As String
        ' A missing value yields defval; CStr turns a numeric value such as a DWORD into its text
        ' form.
        Dim ret as String = CStr(GetRegValue(Registry.CurrentUser, regpath, Section, Key, defval))
        Return ret
    End Function

    ''' <summary>
    ''' Schreibt ein Setting vom cuurentUser hKey
    ''' </summary>
    ''' <param name="regpath">RegPath</param>
    ''' <param name="Section">Section</param>
    ''' <param name="Key">Subkey</param>
    ''' <param name="setting">Wert</param>
    ''' <returns>Success</returns>
    ''' <remarks>Es wird der CurrentUser HKeyClassName verwendet!</remarks>
    Public Shared Function SaveSettingExt(ByVal regpath As String, ByVal Section As String, ByVal Key As String, ByVal setting As String) As Boolean
        ' The setting is a String, so it is stored as REG_SZ; a missing key path is created.
        Dim ret as Boolean = SetRegValue(Registry.CurrentUser,regpath, Section, Key, setting)
        Return ret
    End Function

    ''' <summary>
    ''' Löscht ein Setting vom cuurentUser hKey
    ''' </summary>
    ''' <param name="regpath">Regpath</param>
    ''' <param name="Section">Section</param>
    ''' <param name="Key">SubKey</param>
    ''' <remarks>Es wird der CurrentUser HKeyClassName verwendet!</remarks>
    Public Shared Function DeleteSettingExt(ByVal regpath As String, ByVal Section As String, ByVal Key As String) As Boolean
        ' False when the key or the value does not exist, because DeleteValue throws for a missing
        ' name and the exception is caught.
        Dim ret as Boolean = DeleteRegValue(Registry.CurrentUser, regpath, Section, Key)
        Return ret
    End Function
    
    ''' <summary>
    ''' Listet die Subkeys der Section auf
    ''' </summary>
    ''' <param name="hKey">hKey</param>
    ''' <param name="Section">Section</param>
    ''' <returns>Collection mit Subkeys</returns>
    Public Shared Function EnumerateSections(ByVal hKey As RegistryKey, ByVal Section As String) As Collection
        ' Returns Nothing, not an empty collection, when the section is missing or cannot be
        ' opened; callers must test for Nothing.
        Dim collSects As Collection = Nothing
        Dim subKeys() As String
        Dim index As Integer
        Dim rKey As RegistryKey = Nothing
        Try
            'open the section and create a new collection
            rKey = hKey.OpenSubKey(Section, False)
            If Not rKey Is Nothing Then
                collSects = New Collection
                'get the keys
                subKeys = rKey.GetSubKeyNames()
                ' loop through each dimension of the returned string array
                For index = 0 To UBound(subKeys)
                    collSects.Add(subKeys(index))
                Next index
            End If
        Catch e As Exception
            'no subkeys available
        Finally
            If Not rKey Is Nothing Then rKey.Close()
        End Try
        Return collSects
    End Function

    ''' <summary>
    ''' Liest einen Value aus der Registry
    ''' </summary>
    ''' <param name="hKey">hKey</param>
    ''' <param name="mainsection">mainsection</param>
    ''' <param name="subsection">suibction</param>
    ''' <param name="Key">Key</param>
    ''' <param name="defval">Defaultwert</param>
    Public Shared Function GetRegValue(ByVal hKey As RegistryKey, ByVal mainsection As String, ByVal subsection As String, ByVal Key As String, ByVal defval As Object) As Object
        Dim blnMsg As Boolean = False
        Return GetRegValue(hKey, mainsection, subsection, Key, defval, blnMsg)
    End Function

    ''' <summary>
    ''' Liest einen Value aus der Registry
    ''' </summary>
    ''' <param name="hKey">hKey</param>
    ''' <param name="mainsection">mainsection</param>
    ''' <param name="subsection">suibction</param>
    ''' <param name="Key">Key</param>
    ''' <param name="defval">Defaultwert</param>
    ''' <param name="available">falls der Wert vorhanden ist, wird <c>true</c> zurückgegeben</param>
    Public Shared Function GetRegValue(ByVal hKey As RegistryKey, ByVal mainsection As String, ByVal subsection As String, ByVal Key As String, ByVal defval As Object, ByRef available as Boolean) As Object
        Dim res As Object = defval
        Dim rKey As  RegistryKey = Nothing
        ' Reset first so every early exit, including a caught exception, reports the value as
        ' absent.
        available = False
        Try
            ' An empty subsection reads mainsection itself; otherwise both are joined, e.g.
            ' "Software\App" and "Window" open "Software\App\Window".
            If subsection <> "" Then
                mainsection = mainsection & "\" & subsection
            End If
            rKey = hKey.OpenSubKey(mainsection, False)
            If Not rKey Is Nothing Then
                ' Nothing as the lookup default tells a stored value apart from a missing one; a
                ' stored value is returned as is, not converted to defval's type.
                res = rKey.GetValue(Key, Nothing)
                If (res Is Nothing) Then
                    res = defval 'kein wert vorhanden, Defaulwert verwenden
                Else
                    available = True
                End If
            End If
        Catch e As Exception
            'oops
        Finally
            If Not rKey Is Nothing Then rKey.Close()
        End Try
        Return res
    End Function

    ''' <summary>
    ''' Liest einen String-Wert
    ''' </summary>
    ''' <param name="hKey">hKey</param>
    ''' <param name="mainsection">mainsection</param>
    ''' <param name="subsection">suibction</param>
    ''' <param name="Key">Key</param>
    ''' <param name="defval">Defaultwert</param>
     Public Shared Function GetRegValueString(ByVal hKey As RegistryKey, ByVal mainsection As String, ByVal subsection As String, ByVal Key As String, ByVal defval As Object) As String
        Dim str As String  = CStr(GetRegValue(hKey, mainsection, subsection, Key, defval))
        Return str
     End Function

    ''' <summary>
    ''' Setzt einen Value in der Registry
    ''' </summary>
    ''' <param name="hKey">hKey</param>
    ''' <param name="mainsection">mainsection</param>
    ''' <param name="subsection">suibction</param>
    ''' <param name="Key">Key</param>
    ''' <param name="value">inhalt</param>
    ''' <returns>success</returns>
    Public Shared Function SetRegValue(ByVal hKey As RegistryKey, ByVal mainsection As String, ByVal subsection As String, ByVal Key As String, ByVal value As Object) As Boolean
        Dim res As Boolean
        Dim rKey As  RegistryKey = Nothing
        Try
            res = False
            If subsection <> "" Then
                mainsection = mainsection & "\" & subsection
            End If
            ' Opened writable; when the key is missing, CreateSubKey builds the whole path
            ' including missing parent keys.
            rKey = hKey.OpenSubKey(mainsection, True)
            If Not rKey Is Nothing Then
                rKey.SetValue(Key, value)
            Else
                'section not found
                'we creatae section
                rKey = hKey.CreateSubKey(mainsection)
                rKey.SetValue(Key, value)
            End If
            ' Reached only after SetValue succeeded; any exception, such as denied access, leaves
            ' False.
            res = True
        Catch e As Exception
            res = False
        Finally
            If Not rKey Is Nothing Then rKey.Close()
        End Try
        Return res
    End Function

    ''' <summary>
    ''' Löscht einen Value
    ''' </summary>
    ''' <param name="hKey">hKey</param>
    ''' <param name="mainsection">mainsection</param>
    ''' <param name="subsection">suibction</param>
    ''' <param name="Key">Key</param>
    ''' <returns>success</returns>
    Public Shared Function DeleteRegValue(ByVal hKey As RegistryKey, ByVal mainsection As String, ByVal subsection As String, ByVal Key As String) As Boolean
        Dim res As Boolean = False
        Try
            If subsection <> "" Then
                mainsection = mainsection & "\" & subsection
            End If
            Using rKey As RegistryKey = hKey.OpenSubKey(mainsection, True)
            If Not rKey Is Nothing Then
                rKey.DeleteValue(Key)
                res = True
            End If
            End Using
        Catch e As Exception
            'ok
            res = False
        End Try
        Return res
    End Function

    ''' <summary>
    ''' Liefert ein Array mit den Namen der Untterschlüssel zurück
    ''' </summary>
    ''' <param name="hKey">hKey</param>
    ''' <param name="key">Key</param>
    ''' <returns>Array mit den Namen der Subkeys</returns>
    Public Shared Function GetRegSubKeyNames(ByVal hKey As RegistryKey, ByVal key As String) As String()
        Dim shKey As RegistryKey = hKey.OpenSubKey(key, False)
        If Not IsNothing(shKey) Then
            Return shKey.GetSubKeyNames
        Else
            ' A missing key shows a message box and returns Nothing; an exception from OpenSubKey
            ' is not caught here.
            MsgBox("Registry-Eintrag nicht gefunden")
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Prüft das Zugriffsrecht auf die Registry
    ''' </summary>
    ''' <param name="hKey">hKey</param>
    ''' <param name="lpszSubKey">Sub-Key</param>
    ''' <param name="action">Zugriffsrecht</param>
    ''' <returns>success</returns>
    Public Shared Function RegActionAllowed(ByVal hKey As RegistryKey, ByVal lpszSubKey As String, ByVal action As Short) As Boolean
        Dim res As Boolean = False
        Dim rKey As RegistryKey
        Try
            ' The key is opened only to see whether opening throws, e.g. on denied access; a
            ' missing key returns Nothing without throwing and still counts as allowed.
            rKey = hKey.OpenSubKey(lpszSubKey, (action = REG_WRITE_ALLOWED))
            res = True
        Catch e As Exception
            'oops
        End Try
        Return res
    End Function

End Class
