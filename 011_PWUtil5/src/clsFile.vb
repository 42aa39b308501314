Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Security.AccessControl
Imports System.Security.Principal

''' <summary>
''' Shared file and path helpers. The path helpers work on strings only and never touch the disk.
''' </summary>
Public Class clsFile
    Private Const MAX_PATH As Int16 = 260

    Private Declare Function GetTempFileName Lib "kernel32" Alias "GetTempFileNameA" (ByVal lpszPath As String, ByVal lpPrefixString As String, ByVal wUnique As Integer, ByVal lpTempFileName As String) As Integer
    Private Declare Function GetTempPath Lib "kernel32" Alias "GetTempPathA" (ByVal nBufferLength As Integer, ByVal lpBuffer As String) As Integer

    ''' <summary>
    ''' Counter for fallback temp names when GetTempFileName fails. It is shared by all callers and
    ''' starts at 0, so the first fallback name ends in 0001.
    ''' </summary>
    Private Shared _ctrtempfile As Integer

    ''' <summary>
    ''' checks extension file name to be template extension
    ''' </summary>
    ''' <param name="extension">extension</param>
    ''' <returns>
    ''' true = is a template extension
    ''' false = is not a template extension
    ''' </returns>
    ''' <remarks>
    ''' - 2012-09-13 created
    ''' </remarks>
    Public Shared Function IsTemplateExtension(ByVal extension As String) As Boolean
        Dim res As Boolean
        ' The comparison ignores case, so "tp5" and "Tpw" also count as template extensions.
        res = False
        ' QuaneVel >= 5
        If String.Compare(extension, "TP5", True) = 0 Then
            res = True
            ' QuaneVel 4.x
        ElseIf String.Compare(extension, "TPW", True) = 0 Then
            res = True
        End If

        Return res

    End Function

    ''' <summary>
    ''' allows all access for the specified file
    ''' </summary>
    ''' <param name="filename">file to modify rights</param>
    Public Shared Sub AllowAllAccess(ByVal filename As String)
        ' Any failure (missing file, no right to change the ACL) is handed to
        ' PWDebug.ShowException and not rethrown to the caller.
        Try
            PWDebug.TraceIn()

            ' Create a SecurityIdentifier for "the BUILTIN\Users group" built-in security group.
            Dim builtinUsersSid As New SecurityIdentifier(WellKnownSidType.BuiltinUsersSid, Nothing)

            ' Now create an NTAccount from it.
            Dim builtinUsersAccount As NTAccount = DirectCast(builtinUsersSid.Translate(GetType(NTAccount)), NTAccount)

            ' Get a FileSecurity object that represents the 
            ' current security settings.
            Dim fSecurity As FileSecurity
            ' The current ACL is read first so the new rule is added to the existing entries
            ' rather than replacing them.
            fSecurity = File.GetAccessControl(filename)

            ' Add the FileSystemAccessRule to the security settings. 
            fSecurity.AddAccessRule(New FileSystemAccessRule(builtinUsersAccount, FileSystemRights.FullControl, AccessControlType.Allow))

            ' Set the new access settings.
            File.SetAccessControl(filename, fSecurity)

            PWDebug.TraceOut(Nothing)
        Catch ex As PlatformNotSupportedException
            ' No file ACLs under Mono: the file keeps the access rights it was created with.
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' checks if a file is locked by another process
    ''' </summary>
    ''' <param name="filename">file to check</param>
    ''' <returns>
    ''' false = not locked
    ''' true = locked
    ''' </returns>
    ''' <remarks>
    ''' - 2013-11-28 created
    ''' </remarks>
    Public Shared Function IsFileLocked(ByVal filename As String) As Boolean
        Dim res As Boolean

        res = False

        Dim stream As FileStream = Nothing
        Try
            ' Opening with FileShare.None fails with IOException while any other handle is open. A
            ' missing file raises FileNotFoundException, which is also an IOException, so it
            ' reports True as well. Other exceptions, such as access denied, propagate.
            stream = File.Open(filename, FileMode.Open, FileAccess.Read, FileShare.None)
        Catch e As IOException
            res = True
        Finally
            If stream IsNot Nothing Then
                stream.Close()
                stream.Dispose()
            End If
        End Try

        Return (res)

    End Function

    Public Shared Function TempPath() As String
        ' The buffer is one character longer than the size passed, leaving room for the
        ' terminating null.
        Dim Buffer As String = Space(1024)
        Call GetTempPath(1023, Buffer)
        Dim Returnstring As String
        Returnstring = Trim((Buffer))
        ' The API writes the path followed by a null. Trim removes only the space padding behind
        ' it, so the null stays at the end and is cut here. Example: "C:\Temp\" & Chr(0) & 1014
        ' spaces becomes "C:\Temp\".
        If Right(Returnstring, 1) = Chr(0) Then Returnstring = Left(Returnstring, Len(Returnstring) - 1)
        Returnstring = AddDirSep(Returnstring)
        TempPath = Returnstring
    End Function

    ''' <summary>
    ''' get complete name of an temporary file in the specified directory 
    ''' if no directory is specified the temp directory will be used 
    ''' Warning: The file wird not be created
    ''' </summary>
    ''' <param name="directory">temp file dir</param>
    ''' <returns>complete file name including path</returns>
    Public Shared Function TempFile(ByVal directory As String) As String

        Dim StrPos As Short
        Dim TempFileName As String
        Dim TempPathName As String

        ' Nothing compares equal to "" here, so it also selects the temp directory.
        If directory = "" Then
            directory = TempPath()
        End If

        ' 270 characters leaves room for a full MAX_PATH name plus its terminator.
        TempFileName = Space(270)
        ' With wUnique 0 the API picks a unique name and creates an empty file with it. A return
        ' of 0 means failure. The fallback name is built by hand and is not checked for existence.
        ' Example: "C:\Data" on the first failure gives "C:\Data\QuaneVel0001.tmp".
        If GetTempFileName(directory, "QuaneVel", 0, TempFileName) = 0 Then
            _ctrtempfile = _ctrtempfile + 1
            TempFileName = directory & "\QuaneVel" & Format$(_ctrtempfile, "0000") & ".tmp"
        End If

        TempPathName = Trim(TempFileName)
        ' A name from the API ends at its first null. The fallback name has none and passes
        ' through unchanged.
        StrPos = InStr(TempPathName, Chr(0))
        If StrPos > 0 Then
            TempPathName = Left(TempPathName, StrPos - 1)
        End If
        Return TempPathName

    End Function

    Public Shared Sub ExtKill(ByVal File As String)
        ' Every error is ignored, so a missing or locked file is silently left as it is.
        On Error GoTo errend

        Kill(File)

errend:
    End Sub

    Public Shared Sub ExtFileCopy(ByVal File As String, ByVal newfile As String)

        'reg- verzeichnis loeschen
        If FileExist(newfile) Then ExtKill(newfile)

        On Error GoTo errend
        FileCopy(File, newfile)
errend:
    End Sub

    Public Shared Function FileExist(ByVal srcfile As String) As Boolean
        Dim res As Boolean
        res = False
        ' Null or empty names return False without calling File.Exists. File.Exists is also False
        ' for directories.
        If Not String.IsNullOrEmpty(srcfile) Then
            res = IO.File.Exists(srcfile)
        End If
        Return res
    End Function


    Public Shared Function GetExtension(ByVal File As String) As String
        Dim chr As String
        Dim CtrPos As Integer
        Dim strExtension As String

        strExtension = ""
        ' Scans from the end. A separator before any dot means no extension. Examples:
        ' "C:\a\b.txt" gives "txt", "C:\a.b\file" gives "", "file." gives "". A name with no dot
        ' and no separator is returned whole: "README" gives "README".
        For CtrPos = Len(File) To 1 Step -1
            chr = Mid$(File, CtrPos, 1)

            Select Case chr
                Case "\", "/"
                    strExtension = ""
                    Exit For

                Case "."
                    Exit For
                Case Else
                    strExtension = chr & strExtension
            End Select
        Next
        GetExtension = strExtension
    End Function

    Public Shared Function StripPath(ByVal File As String) As String
        Dim Pos1 As Short
        Dim Pos2 As Short
        Dim ret As String

        Pos1 = 0
        ' Backslashes are searched first; "/" is used only when the string contains no backslash
        ' at all. Examples: "a/b\c" gives "c", but "a\b/c" gives "b/c". No separator returns the
        ' whole string.
        Pos1 = InStr(File, "\")
        Pos2 = 0
        If Pos1 > 0 Then
            Do Until Pos1 = 0
                Pos2 = Pos1
                Pos1 = InStr(Pos2 + 1, File, "\")
            Loop
        Else
            Pos1 = InStr(File, "/")
            Do Until Pos1 = 0
                Pos2 = Pos1
                Pos1 = InStr(Pos2 + 1, File, "/")
            Loop
        End If
        ret = Right(File, Len(File) - Pos2)

        StripPath = ret
    End Function

    ''' <summary>
    ''' add directory sep at end of directory
    ''' </summary>
    ''' <param name="strPathName">directory</param>
    ''' <returns></returns>
    Public Shared Function AddDirSep(ByVal strPathName As String) As String

        ' Trailing spaces are removed first. A path already ending in "/" or "\" is kept as is,
        ' and "" becomes "\".
        strPathName = RTrim(strPathName)

        If Right(strPathName, Len("/")) <> "/" And Right(strPathName, Len("\")) <> "\" Then
            strPathName = strPathName & "\"
        End If

        Return strPathName
    End Function

    Public Shared Function GetPath(ByVal File As String) As String
        Dim Pos1 As Short
        Dim Pos2 As Short
        Dim ret As String

        Pos1 = 0
        Pos2 = 0
        ' Same separator rule as StripPath. The result keeps the last separator: "C:\a\b.txt"
        ' gives "C:\a\". A name without a separator gives "".
        Pos1 = InStr(File, "\")
        If Pos1 > 0 Then
            Do Until Pos1 = 0
                Pos2 = Pos1
                Pos1 = InStr(Pos2 + 1, File, "\")
            Loop
        Else
            Pos1 = InStr(File, "/")
            Do Until Pos1 = 0
                Pos2 = Pos1
                Pos1 = InStr(Pos2 + 1, File, "/")
            Loop
        End If
        ret = Left(File, Pos2)

        GetPath = ret
    End Function

    ''' <summary>
    ''' This method starts all the work, and can also be used by an external programs.
    ''' This method accepts three input parameters:
    '''     - src: The directory name of a source directory.
    '''     - dst: The directory name of a destination directory. 
    '''     This directory is created if it doesn't exist. 
    '''     If the directory alreay exists, new files and sub-directories are added to the directory and existing files are overwritten.
    '''     - role: (optional) The role to add to the target folder
    ''' </summary>
    ''' <param name="src">The directory name of a source directory</param>
    ''' <param name="dst">The directory name of a destination directory. 
    ''' This directory is created if it doesn't exist.</param>
    ''' <param name="role">The role to add to the target folder</param>
    ''' <remarks></remarks>
    ''' <history>
    ''' - 2015-06-25 added role parameter
    ''' - 2010-04-23 created
    ''' </history>
    Public Shared Sub CopyDirectory(ByVal src As String, ByVal dst As String, Optional ByVal role As FileSystemAccessRule = Nothing)


        ' add dirsep to target directory
        dst = AddDirSep(dst)

        ' if the destination directory doesn't exist, create it. 
        If Not Directory.Exists(dst) Then
            ' Existing entries in dst that are not in src are kept. Files with the same name are
            ' overwritten below.
            Directory.CreateDirectory(dst)
        End If

        ' now copy all of the entries
        For Each dirPath As String In Directory.GetFileSystemEntries(src)

            ' copy directories recursive
            Dim dstPath As String = dst + Path.GetFileName(dirPath)

            ' Directories are copied depth first. The role is added to each copied file and
            ' subdirectory, after its contents, but never to dst itself.
            If Directory.Exists(dirPath) Then
                CopyDirectory(dirPath, dstPath, role)
                If role IsNot Nothing Then
                    ' if role not null add it to acl
                    Dim ds As DirectorySecurity = Directory.GetAccessControl(dstPath)
                    ds.AddAccessRule(role)
                    Directory.SetAccessControl(dstPath, ds)
                End If

            Else

                ' Just copy the file (using System.IO);
                ' existing files are overwritten without causing an error
                File.Copy(dirPath, dstPath, True)
                If role IsNot Nothing Then
                    ' if role not null add it to acl
                    Dim fs As FileSecurity = File.GetAccessControl(dstPath)
                    fs.AddAccessRule(role)
                    File.SetAccessControl(dstPath, fs)
                End If

            End If
        Next
    End Sub

End Class
