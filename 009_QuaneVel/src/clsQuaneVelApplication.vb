Imports System.Threading
Imports Microsoft.Win32
Imports PWUtil5

Namespace QuaneVel
''' <summary>
''' Class for sharing command line information. To be read by sub Main()
''' </summary>
''' <remarks>Command Line could be a way more complex class then just a string,
''' since we've got an application class, running hte whole program, then we've
''' in VB.Net got an WindowsForm Startup class too, for more details refer to the
''' shared variable My.Application.StartupNextInstance which is typed WindowsFormsApplicationBase.StartupNextInstanceEventArgs
''' </remarks>
''' 
Public Class clsQuaneVelApplication

    '[6.1.0 increase start up performance by using class library user32 instead Process.getprocessesbyname]
    Private Declare Auto Function FindWindow Lib "user32" (
       ByVal lpClassName As String,
       ByVal lpWindowName As String) As Integer

    Private m_KeyMain As RegistryKey = Nothing


    ''' <summary>
    ''' Starts the application at most once per sandbox name. It returns False when another instance
    ''' received the command line, or a library check failed.
    ''' </summary>
    Public Function Run() As Boolean
        Dim result As Boolean = False
        Dim m As Mutex = Nothing
        Dim createdNew As Boolean = True

        Dim manager As New clsCmdLine(Environment.CommandLine, True)
        'Sandbox
        Dim cmdline As clsCmdLineEntry = manager.GetCmdLineEntry("SANDBOX")
        Dim sandboxvalue As String = ""

        'Init Log4net
        PWUtil5.PWDebug.InitializeLog4Net()

        QuaneVelSystemInformation = New clsSystemInformation
        m_KeyMain = QuaneVelSystemInformation.KeyMain

        'basic syncography for gui-thread
        AsyncResultNoResult.GUIThread = Thread.CurrentThread

        If cmdline IsNot Nothing AndAlso Not String.IsNullOrEmpty(cmdline.Value) Then
            sandboxvalue = cmdline.Value
        End If

        'sandbox means all possibilities
        If sandboxvalue = "" Then
            'no sandbox - then test if the single instance flag is set
            Dim singleinstance As New clsProgramParameterSingleInstance
            singleinstance.ReadFromRegistry()
            If CShort(singleinstance.Value) <> 0 Then
                ' Without a sandbox, single-instance mode has every start share this one fixed
                ' mutex name.
                sandboxvalue = "{C031DAA7-D778-4758-8D54-D285B6A06DC8}"
            End If
        End If

        If sandboxvalue <> "" Then
            ' The mutex is requested as owned. createdNew is False when another process already
            ' holds a mutex with this name.
            m = New Mutex(True, sandboxvalue, createdNew)
            If Not createdNew Then
                Dim iHwnd As Integer
                Dim sClassName As String = Nothing
                ' The lookup succeeds only if the running instance's window title is exactly the
                ' sandbox value followed by this marker.
                Dim iWndName As String = sandboxvalue & "######QUANEVEL######"
                iHwnd = FindWindow(sClassName, iWndName)
                ' If no window is found, a new instance starts as when sending fails.
                If iHwnd <> 0 Then
                    'SendDataToWindow takes only one parameter!

                    Dim i As Integer
                    Dim commandline As String = ""
                    Dim args() As String = Environment.GetCommandLineArgs
                    ' args(0), the program path, is skipped. The rest are joined with spaces, so
                    ' "a" and "b c" become "a b c" and their quoting is lost.
                    For i = 1 To args.Length - 1
                        commandline = commandline & args(i) & " "
                    Next
                    ' If sending fails, a new instance starts anyway even though the other process
                    ' holds the mutex.
                    If Not SendDataToWindow(New IntPtr(iHwnd), commandline.TrimEnd) Then
                        createdNew = True
                    End If
                Else
                    createdNew = True
                End If
            End If
        End If

        If createdNew Then
            result = True

            Try
                ' Libraries are checked in order, each only if the previous one passed. The first
                ' failure shows a message and stops startup.
                modPWUtil.Check()
            Catch
                MsgBox("QuaneVel" & " was unable to load the dll <PWUTIL.DLL>. Please check your installation." & vbNewLine &
                       "It is necessary that at least version " & "6.1.0.15" & " is installed on your system.", MsgBoxStyle.Information)
                result = False
            End Try

            If result Then
                Try
                    modJALREFEN.Check()
                Catch
                    MsgBox("QuaneVel" & " was unable to load the dll <DLL>. Please check your installation." & vbNewLine &
                           "It is necessary that at least version " & "6.1.0.15" & " is installed on your system.", MsgBoxStyle.Information)
                    result = False
                End Try
            End If
            If result Then
                Try
                    modMagicLibrary.Check()
                Catch
                    MsgBox("QuaneVel" & " was unable to load the dll <DotNetMagic.DLL>. Please check your installation." & vbNewLine &
                           "It is necessary that at least version " & "6.0.0" & " is installed on your system.", MsgBoxStyle.Information)
                    result = False
                End Try
            End If

            '# Start main application
            If result Then
                MainPW(QuaneVelSystemInformation, manager, sandboxvalue)
            End If
        End If

        ' The mutex stays held until this point, so any start with the same name made while Run is
        ' executing is redirected.
        If m IsNot Nothing Then
            m.Close()
            m = Nothing
        End If
        QuaneVelSystemInformation = Nothing
        Return result
    End Function

    Public ReadOnly Property HardExit() As Boolean
        Get
            Dim bol As Boolean = True

            If Not m_KeyMain Is Nothing Then
                ' Defaults to True when the key or value is missing. Only the text YES, in any
                ' letter case, counts.
                bol = (PWUtil5.clsRegistry.GetRegValue(m_KeyMain, "PWPO", "", "ForceExit", "YES").ToString.ToUpper = "YES")
            End If
            Return bol
        End Get
    End Property

    Public Sub New()
    End Sub

End Class
End Namespace
