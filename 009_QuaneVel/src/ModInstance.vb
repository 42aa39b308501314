' Finds another running copy of this executable and hands control to it through Win32 calls.
' GetRunningInstance looks for a process with the same name and executable file.
' SwitchToProcessInstance passes that process's main window handle to SwitchToWindowInstance,
' which restores and foregrounds the window and sends the command line as a WM_COPYDATA message
' through SendDataToWindow. ForceForegroundWindow is a separate way to bring a window to the
' front, temporarily sharing input state between two threads.
Imports System.Diagnostics
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports PWUtil5
Namespace QuaneVel
Module modInstance
    Private Const WM_COPYDATA As Integer = 74

    Public Enum WindowShowStyle As UInteger
        Hide = 0
        ShowNormal = 1
        ShowMinimized = 2
        ShowMaximized = 3
        Maximize = 3
        ShowNormalNoActivate = 4
        Show = 5
        Minimize = 6
        ShowMinNoActivate = 7
        ShowNoActivate = 8
        Restore = 9
        ShowDefault = 10
        ForceMinimized = 11
    End Enum

    <DllImport("user32.dll")>
    Public Function AttachThreadInput(ByVal idAttach As UInt32, ByVal idAttachTo As UInt32,
        ByVal fAttach As Boolean) As Boolean
    End Function
    ''' <summary>
    ''' Returns the id of the thread that created the window; lpdwProcessId receives the process id.
    ''' </summary>
    <DllImport("user32.dll", SetLastError:=True)>
    Private Function GetWindowThreadProcessId(ByVal hwnd As IntPtr,
        ByRef lpdwProcessId As Int32) As Int32
    End Function
    <DllImport("USER32.DLL")>
    Private Function IsIconic(ByVal hWnd As IntPtr) As Int32
    End Function

    <DllImport("USER32.DLL")>
    Private Function ShowWindow(ByVal hWnd As IntPtr, ByVal nCmdShow As Int32) As Int32
    End Function

    <DllImport("USER32.DLL")>
    Private Function SetForegroundWindow(ByVal hWnd As IntPtr) As Int32
    End Function

    <DllImport("kernel32.dll")>
    Private Function LocalFree(ByVal p As IntPtr) As IntPtr
    End Function

    <DllImport("kernel32.dll")>
    Private Function LocalAlloc(ByVal flag As Integer, ByVal size As Integer) As IntPtr
    End Function

    <DllImport("USER32.DLL")>
    Private Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As Int32,
        ByVal wParam As IntPtr, ByRef lParam As CopyDataStruct) As Int32
    End Function

    ''' <summary>
    ''' Field order matches the native COPYDATASTRUCT. Dispose frees the LocalAlloc buffer and zeros
    ''' lpData, so a second Dispose on the same value frees nothing.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Structure CopyDataStruct : Implements IDisposable
        Public dwData As IntPtr
        Public cbData As Int32
        Public lpData As IntPtr
        Public Sub Dispose() Implements System.IDisposable.Dispose
            If lpData <> IntPtr.Zero Then
                LocalFree(lpData)
                lpData = IntPtr.Zero
            End If
        End Sub
    End Structure

    <DllImport("user32.dll", CharSet:=CharSet.Ansi, ExactSpelling:=True,
    SetLastError:=True)>
    Private Function GetForegroundWindow() As IntPtr
    End Function


    ''' <summary>
    ''' Returns the first other process with the same process name whose main module file gives the
    ''' same clsFile.StripPath result as this assembly's location, or Nothing.
    ''' </summary>
    Public Function GetRunningInstance() As Process

        Dim res As Process = Nothing

        Debug.WriteLine("test")
        ' Get the current process.
        Dim currentProcess As Process = System.Diagnostics.Process.GetCurrentProcess()
        Debug.WriteLine("test1")
        ' Get all instances of this application.
        Try

            Dim prcs As Process() = System.Diagnostics.Process.GetProcessesByName(currentProcess.ProcessName)
            Debug.WriteLine("test2")
            Dim prc As Process

            Dim s As String
            s = System.Reflection.Assembly.GetExecutingAssembly().Location
            s = s.Replace("/", "\\")
            s = clsFile.StripPath(s)
            For Each prc In prcs
                ' Ignore the current process.
                If (prc.Id <> currentProcess.Id) Then
                    ' Make sure that the process is running from the exe file.
                    If (s = clsFile.StripPath(prc.MainModule.FileName)) Then
                        ' Return the other process instance.
                        res = prc
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception
            ' Any exception, for example when MainModule of another process can't be read, ends
            ' the whole search with a message box and a Nothing result.
            MsgBox(ex.ToString)
        End Try

        GetRunningInstance = res
    End Function
    ''' <summary>
    ''' Returns True at once if hWnd is already in the foreground, without restoring it. Otherwise
    ''' the result is that of SetForegroundWindow, and the window is then restored if minimized or
    ''' shown.
    ''' </summary>
    Public Function ForceForegroundWindow(ByVal hWnd As IntPtr) As Boolean
        ForceForegroundWindow = False
        If (hWnd = GetForegroundWindow) Then
            ForceForegroundWindow = True
        Else
            Dim foregroundWindow As UInt32 = 0
            Dim currentThreadId As UInt32 = 0

            foregroundWindow = GetWindowThreadProcessId(GetForegroundWindow, IntPtr.Zero)
            ' Despite its name, currentThreadId holds the thread of the target window, not of the
            ' caller.
            currentThreadId = GetWindowThreadProcessId(hWnd, IntPtr.Zero)

            If Not (foregroundWindow = currentThreadId) Then
                ' Attaching the foreground window's thread input to the target's thread lets
                ' SetForegroundWindow take effect; the link is removed right after.
                AttachThreadInput(foregroundWindow, currentThreadId, True)
                ForceForegroundWindow = (SetForegroundWindow(hWnd) <> 0)
                AttachThreadInput(foregroundWindow, currentThreadId, False)
            Else
                ForceForegroundWindow = (SetForegroundWindow(hWnd) <> 0)
            End If

            If (IsIconic(hWnd) <> 0) Then
                ShowWindow(hWnd, WindowShowStyle.Restore)
            Else
                ShowWindow(hWnd, WindowShowStyle.Show)
            End If
        End If
    End Function

    Public Function SwitchToProcessInstance(ByVal proc As Process, ByVal cmdline As String) As Boolean

        ' A process with no main window has a zero handle here, which makes the result False.
        SwitchToProcessInstance = SwitchToWindowInstance(proc.MainWindowHandle, cmdline)

    End Function

    Public Function SwitchToWindowInstance(ByVal hwnd As IntPtr, ByVal cmdline As String) As Boolean
        Dim res As Boolean = False
        If hwnd.ToInt32 <> IntPtr.Zero.ToInt32 Then
            ' Restore window if minimized.
            If modInstance.IsIconic(hwnd) <> 0 Then
                modInstance.ShowWindow(hwnd, WindowShowStyle.Restore)
            End If

            ' Set foreground window.
            modInstance.SetForegroundWindow(hwnd)

            ' Send command-line arguments.
            If cmdline <> "" Then
                modInstance.SendDataToWindow(hwnd, cmdline)
            End If
            ' True means the window was activated; whether the command line arrived is not
            ' checked.
            res = True
        End If

        SwitchToWindowInstance = res
    End Function

    ''' <summary>
    ''' Returns False only when preparing or sending throws; a True result says nothing about what
    ''' the receiving window did with the message.
    ''' </summary>
    Public Function SendDataToWindow(ByVal hwnd As IntPtr, ByVal args As String) As Boolean

        SendDataToWindow = False

        ' Prepare the CopyData structure.
        Dim cds As New CopyDataStruct()
        Try

            ' This is the size in bytes of the UTF-16 text plus a terminating null: 'ab' gives (2
            ' + 1) * 2 = 6.
            cds.cbData = (args.Length + 1) * 2
            ' &H40 requests zero-initialized memory, so the last character, which Marshal.Copy
            ' does not write, stays the null terminator.
            cds.lpData = LocalAlloc(&H40, cds.cbData)
            Marshal.Copy(args.ToCharArray(), 0, cds.lpData, args.Length)
            cds.dwData = New System.IntPtr(1)

            ' Send the WM_COPYDATA message.
            SendMessage(hwnd, WM_COPYDATA, System.IntPtr.Zero, cds)
            SendDataToWindow = True
        Catch
        Finally
            ' SendMessage blocks until the target has handled WM_COPYDATA, so the buffer can be
            ' freed here afterwards.
            cds.Dispose()
        End Try
    End Function

End Module
End Namespace
