' Works out the program's folders once in the constructor: the install folder, its XML and XSL
' subfolders, and the shared data, schema and template folders. It serves these, along with fixed
' registry path strings, through IQuaneVelSystemInformation. The members are private
' implementations, so they are reachable only through that interface. Three registry keys are
' opened on first use and cached, and Dispose closes them.
Option Strict On
Option Explicit On

Imports System.IO
Imports JALREFEN
Imports Microsoft.Win32
Imports System.Windows.Forms

Imports PWUtil5

Namespace QuaneVel

Public Class clsSystemInformation
    Inherits clsPWBase
    Implements JALREFEN.Interfaces.IQuaneVelSystemInformation

    Private m_Path As String
    Private m_XMLTemplatePath As String
    Private m_XSLTemplatePath As String
    Private m_XMLSchemaPath As String
    Private m_QuanevelCommonDataPath As String = ""
    Private m_QuanevelTemplatePath As String = ""

    ''' <summary>
    ''' ANSI entry point: the path is written into the caller's string buffer, and the call returns
    ''' 0 on success.
    ''' </summary>
    Private Declare Function SHGetFolderPath Lib "shell32.dll" Alias "SHGetFolderPathA" (ByVal hwndOwner As Integer, ByVal nFolder As Integer, ByVal hToken As Integer, ByVal dwFlags As Integer, ByVal lpszPath As String) As Integer

    Private Const CSIDL_COMMON_APPDATA As Integer = &H23

    Private m_RegKeyAddins As RegistryKey = Nothing
    Private m_RegKeyMain As RegistryKey = Nothing
    Private m_RegKeySettings As RegistryKey = Nothing
    Friend Sub New()
        Dim res As Integer
        Dim pf As String

        m_Path = GlobalConsts.GetApplicationPath()
        ' Both template folders are appended directly, so they rely on the application path ending
        ' with a separator.
        m_XMLTemplatePath = m_Path & "XmlData\"
        m_XSLTemplatePath = m_Path & "XslData\"

        ' A buffer of 260 characters, the Windows path limit, for the API to fill.
        pf = Space(260)
        Try


            res = SHGetFolderPath(0, CSIDL_COMMON_APPDATA, 0, &H0, pf) ' fills pf with CSIDL_COMMON_APPDATA folder

        Catch ex As Exception
            res = -1
        End Try

        ' A failed call, or an exception from it, falls back to the install folder: shared data is
        ' the install folder itself, and templates sit in its ProjectTemplate subfolder.
        If res <> 0 Then
            pf = m_Path
            m_QuanevelTemplatePath = pf
        Else
            ' The API writes a null-terminated string into the padded buffer, so only the text
            ' before the first null character is kept.
            pf = clsStringUtil.NextString(pf, Chr(0))
            ' Templates sit one level above the versioned data folder. For example:
            ' C:\ProgramData\Sample Instruments Society\ProjectTemplate\ against
            ' C:\ProgramData\Sample Instruments Society\QuaneVel 6.0\.
            m_QuanevelTemplatePath = clsFile.AddDirSep(pf) & "Sample Instruments Society\"
            pf = clsFile.AddDirSep(pf) & "Sample Instruments Society\QuaneVel 6.0\"
        End If
        m_QuanevelTemplatePath &= "ProjectTemplate\"

        m_QuanevelCommonDataPath = pf

        ' Schemas always live under the shared data folder, whichever branch chose it.
        m_XMLSchemaPath = pf & "FDT XML Schemas\"

    End Sub

    ''' <summary>
    ''' Keys are closed only on an explicit dispose, but the references are dropped in both cases.
    ''' </summary>
    Protected Overrides Function Dispose(disposing As Boolean) As Boolean
        If disposing Then
            If m_RegKeyAddins IsNot Nothing Then
                m_RegKeyAddins.Close()
            End If
            If m_RegKeyMain IsNot Nothing Then
                m_RegKeyMain.Close()
            End If
            If m_RegKeySettings IsNot Nothing Then
                m_RegKeySettings.Close()
            End If
        End If
        m_RegKeyAddins = Nothing
        m_RegKeyMain = Nothing
        m_RegKeySettings = Nothing
        Return MyBase.Dispose(disposing)
    End Function

    Private ReadOnly Property CommonAppSettingsPath As String Implements Interfaces.IQuaneVelSystemInformation.CommonAppSettingsPath
        Get
            Return m_QuanevelCommonDataPath
        End Get
    End Property

    ''' <summary>
    ''' The current-user and local-machine paths are the same relative string, one under each hive;
    ''' the core path is their parent.
    ''' </summary>
    Private ReadOnly Property CurrentUserRegistryPath As String Implements Interfaces.IQuaneVelSystemInformation.CurrentUserRegistryPath
        Get
            Return "Software\QuaneVel\QuaneVel 6.0\"
        End Get
    End Property

    Private ReadOnly Property LocalMachineRegistryCorePath As String Implements Interfaces.IQuaneVelSystemInformation.LocalMachineRegistryCorePath
        Get
            Return "Software\QuaneVel\"
        End Get
    End Property

    Private ReadOnly Property LocalMachineRegistryPath As String Implements Interfaces.IQuaneVelSystemInformation.LocalMachineRegistryPath
        Get
            Return "Software\QuaneVel\QuaneVel 6.0\"
        End Get
    End Property

    Private ReadOnly Property Path As String Implements Interfaces.IQuaneVelSystemInformation.Path
        Get
            Return m_Path
        End Get
    End Property

    Private ReadOnly Property TemplatePath As String Implements Interfaces.IQuaneVelSystemInformation.TemplatePath
        Get
            Return m_QuanevelTemplatePath
        End Get
    End Property

    Private ReadOnly Property XMLSchemaPath As String Implements Interfaces.IQuaneVelSystemInformation.XMLSchemaPath
        Get
            Return m_XMLSchemaPath
        End Get
    End Property

    Private ReadOnly Property XMLTemplatePath As String Implements Interfaces.IQuaneVelSystemInformation.XMLTemplatePath
        Get
            Return m_XMLTemplatePath
        End Get
    End Property

    Private ReadOnly Property XSLTemplatePath As String Implements Interfaces.IQuaneVelSystemInformation.XSLTemplatePath
        Get
            Return m_XSLTemplatePath
        End Get
    End Property

    ''' <summary>
    ''' Opens the add-ins key read-only on first use and hands back the same cached key afterwards.
    ''' If the key does not exist, the field stays Nothing and the next call tries again. Errors are
    ''' reported and yield Nothing.
    ''' </summary>
    Private ReadOnly Property KeyAddins As Microsoft.Win32.RegistryKey Implements Interfaces.IQuaneVelSystemInformation.KeyAddins
        Get
            Dim rk As RegistryKey = Nothing
            Try
                PWDebug.TraceIn()
                If m_RegKeyAddins Is Nothing Then
                    m_RegKeyAddins = Registry.LocalMachine.OpenSubKey(QuaneVelSystemInformation.LocalMachineRegistryPath & "PWADDIN", False)
                End If
                rk = m_RegKeyAddins
                PWDebug.TraceOut(Nothing)
            Catch ex As Exception
                PWDebug.ShowException(ex)
            End Try
            Return rk
        End Get
    End Property


    ''' <summary>
    ''' Same caching as KeyAddins, applied to the main local-machine key.
    ''' </summary>
    Private ReadOnly Property KeyMain As Microsoft.Win32.RegistryKey Implements Interfaces.IQuaneVelSystemInformation.KeyMain
        Get
            Dim rk As RegistryKey = Nothing

            Try
                PWDebug.TraceIn()
                If m_RegKeyMain Is Nothing Then
                    m_RegKeyMain = Registry.LocalMachine.OpenSubKey(QuaneVelSystemInformation.LocalMachineRegistryPath, False)
                End If
                rk = m_RegKeyMain
                PWDebug.TraceOut(Nothing)
            Catch ex As Exception
                PWDebug.ShowException(ex)
            End Try
            Return rk
        End Get
    End Property

    ''' <summary>
    ''' The per-user settings key is opened writable and created when missing. A failure to create
    ''' it is ignored, which leaves Nothing for the caller.
    ''' </summary>
    Private ReadOnly Property KeySettings As Microsoft.Win32.RegistryKey Implements Interfaces.IQuaneVelSystemInformation.KeySettings
        Get
            Dim rk As RegistryKey = Nothing
            Try
                PWDebug.TraceIn()
                If m_RegKeySettings Is Nothing Then
                    m_RegKeySettings = Registry.CurrentUser.OpenSubKey(QuaneVelSystemInformation.CurrentUserRegistryPath & "Settings", True)
                    If m_RegKeySettings Is Nothing Then
                        Try
                            m_RegKeySettings = Registry.CurrentUser.CreateSubKey(QuaneVelSystemInformation.CurrentUserRegistryPath & "Settings")

                        Catch ex As Exception
                        End Try

                    End If
                End If
                rk = m_RegKeySettings
                PWDebug.TraceOut(Nothing)
            Catch ex As Exception
                PWDebug.ShowException(ex)
            End Try
            Return rk
        End Get
    End Property

End Class

End Namespace
