Option Strict Off
Option Explicit On 

Imports System.Runtime.InteropServices
Imports System.Threading
Imports QuaneVel.modInstance
Imports PWUtil5
Imports JALREFEN
Imports DotNetMagic


Namespace QuaneVel
Module modMain

    Private Declare Auto Function FindWindow Lib "user32" (ByVal lpClassName As String, _
        ByVal lpWindowName As String) As Integer

    <STAThread()> _
    Public Sub Main(ByVal args() As String)
        Dim m_xAppMutex As System.Threading.Mutex = Nothing
        Dim bFirst As Boolean = True
        Dim lHWND As Integer
        Dim sText As String = Nothing
        Dim sClass As String = "{F9176747-26EF-4630-BA58-C9C266CD9B37}######QUANEVEL######"
        Dim ForceExit As Boolean = False
        PWDebug.InitializeLog4Net()
        ' Set the global system information objects
        QuaneVelSystemInformation = New clsSystemInformation()
        ' Set main thread
        AsyncResultNoResult.GUIThread = Thread.CurrentThread
        ' Single Instance anforderung is not used by OEM customizing
        Dim m_xSingleInstanceParameter As New clsProgramParameterSingleInstance
        m_xSingleInstanceParameter.ReadFromRegistry()
        If CShort(m_xSingleInstanceParameter.Value) Then
            ' Passing True asks for ownership, and bFirst comes back False when another copy
            ' already holds this named mutex. The handle stays open until Main ends so that later
            ' starts see it.
            m_xAppMutex = New System.Threading.Mutex(True, "{F9176747-26EF-4630-BA58-C9C266CD9B37}", bFirst)
            ' FindWindow gets Nothing as the class, so the running copy is found by its window
            ' title alone.
            If Not bFirst Then
                'AP werde bereits ausgeführt,
                'Esten Appinstanzzu suchen
                lHWND = FindWindow(sText, sClass)
                'Wennn die erste Appinstanz gefunden ist,
                'Programstart an erste Appinstanz senden
                If lHWND Then
                    Dim sAppCommandLine As String = ""
                    Dim strArgs() As String
                    Dim I As Integer

                    ' Daten zusammenstellen und in Console ausgeben
                    strArgs = System.Environment.GetCommandLineArgs()
                    ' Starting at 1 skips the executable path. The arguments are joined with
                    ' single spaces, and the trailing space is trimmed before sending.
                    For I = 1 To strArgs.Length() - 1
                        sAppCommandLine = sAppCommandLine & strArgs(I) & " "
                    Next

                    'die Windowsmeldung WM_COPYDATA benutzen, um den
                    'Programstart an Appinstanz zu senden
                    If Not SendDataToWindow(New System.IntPtr(lHWND), sAppCommandLine.TrimEnd) Then
                        ' If the send fails, this copy starts as if it were the first.
                        bFirst = True
                    End If
                Else
                    ' If no window of the running copy is found, this copy also starts as if it were the first.
                    bFirst = True
                End If
            End If
        End If
        ' When single instance is off, bFirst stays True and no mutex is created.
        If bFirst Then
            Try
                modPWUtil.Check()
            Catch
                MsgBox("QuaneVel was unable to load the dll <PWUTIL.DLL>. " & _
                    "Please check your installation." & vbCrLf & _
                    "It is necessary that at least version 5.0.3.2 is installed on your system.", MsgBoxStyle.Information)
                Exit Sub
            End Try
            Try
                modJALREFEN.Check()
            Catch
                MsgBox("QuaneVel was unable to load the dll <DLL>. " & _
                    "Please check your installation." & vbCrLf & _
                    "It is necessary that at least version 5.0.3.2 is installed on your system.", MsgBoxStyle.Information)
                Exit Sub
            End Try
            Try
                modMagicLibrary.Check()
            Catch
                MsgBox("QuaneVel was unable to load the dll <DotNetMagic.DLL>. " & _
                    "Please check your installation." & vbCrLf & _
                    "It is necessary that at least version 6.0.0 is installed on your system.", MsgBoxStyle.Information)
                Exit Sub
            End Try

            modMainPW.MainPW(QuaneVelSystemInformation, args)
            '03.08.2015
            ' QuaneVel Customizing - To avoid delay in application closure issue
            ' TFS - 3363
            ForceExit = clsRegistry.GetRegValue(QuaneVelSystemInformation.KeyMain, "PWPO", "", "ForceExit", "YES").ToString().ToUpper() = "YES"
        End If

        ' uninitialise the global system information objects
        If m_xAppMutex IsNot Nothing Then
            m_xAppMutex.Close()
            m_xAppMutex = Nothing
        End If
        QuaneVelSystemInformation = Nothing

        ' Environment.Exit ends the process even if other foreground threads still run. ForceExit
        ' is only set by a copy that ran the main window.
        If ForceExit Then
            Environment.Exit(0)
        End If
    End Sub

    Friend Sub DoEvents()
        ' Static flag makes nested calls return at once. Finally clears it even when DoEvents
        ' throws.
        Static s_DoEventsReentrance As Boolean
        If s_DoEventsReentrance Then Exit Sub
        s_DoEventsReentrance = True
        Try
            Application.DoEvents()
        Catch ex As Exception
            'Do Notthing
        Finally
            s_DoEventsReentrance = False
        End Try
    End Sub

End Module
End Namespace
