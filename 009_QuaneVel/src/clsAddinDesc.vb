' Describes one registered add-in. The constructor reads its display name, manufacturer, protected
' flag and state from the local-machine registry once, and the read-only properties then return
' those cached values. Only Loaded and GetAddinWrapper look anything up afterwards, asking the
' running program for the add-in's wrapper by Id.
Option Strict Off
Option Explicit On

Imports PWUtil5

Namespace QuaneVel

Public Class clsAddinDesc

    Private m_RegSection As String = ""
    Private m_RegBasePath As String = ""
    Private m_AddinState As Integer = -1

    Private m_Id As String = ""
    Private m_Name As String = ""
    Private m_Manufacturer As String = ""

    Private m_ProtectedFlag As Boolean = False

    Private m_VersionNumber As Long = 0

    Public Sub New(ByVal id As String, ByVal regbasepath As String, ByVal regsection As String, ByVal versionnumber As Long, ByVal vendoraddin As Boolean)
        Dim st As Object

        ' Non-vendor add-ins live under a PWADDIN subkey of the base path, and that extended path
        ' is what RegBasePath later returns. State is read first from regsection and, when that
        ' value is absent, from a section named by the id, with -1 as the default. Vendor add-ins
        ' read State straight from regsection, with 1 as the default.
        If vendoraddin = False Then
            regbasepath = regbasepath & "\PWADDIN"
            st = clsRegistry.GetRegValue(Microsoft.Win32.Registry.LocalMachine, regbasepath, regsection, "State", Nothing)
            If st Is Nothing Then
                st = clsRegistry.GetRegValue(Microsoft.Win32.Registry.LocalMachine, regbasepath, id, "State", -1)
            End If
        Else
            st = clsRegistry.GetRegValue(Microsoft.Win32.Registry.LocalMachine, regbasepath, regsection, "State", 1)
        End If
        m_Name = CStr(clsRegistry.GetRegValue(Microsoft.Win32.Registry.LocalMachine, regbasepath, regsection, "", ""))
        ' Only a stored value equal to 1 counts as protected; a missing value falls back to 0, so
        ' the flag is false.
        m_ProtectedFlag = clsRegistry.GetRegValue(Microsoft.Win32.Registry.LocalMachine, regbasepath, regsection, "Protected", 0) = 1
        m_Manufacturer = CStr(clsRegistry.GetRegValue(Microsoft.Win32.Registry.LocalMachine, regbasepath, regsection, "Manufacturer", ""))
        m_Id = id
        m_RegBasePath = regbasepath
        m_RegSection = regsection
        m_AddinState = CInt(st)
        m_VersionNumber = versionnumber

    End Sub

    Public ReadOnly Property Id() As String
        Get
            Return m_Id
        End Get
    End Property

    Public ReadOnly Property RegBasePath() As String
        Get
            Return m_RegBasePath
        End Get
    End Property

    Public ReadOnly Property RegSection() As String
        Get
            Return m_RegSection
        End Get
    End Property

    Public ReadOnly Property AddinState() As Integer
        Get
            Return m_AddinState
        End Get
    End Property

    ''' <summary>
    ''' True while the program can hand back a wrapper for this Id; a failed lookup counts as not
    ''' loaded.
    ''' </summary>
    Public ReadOnly Property Loaded() As Boolean
        Get
            Return GetAddinWrapper() IsNot Nothing
        End Get
    End Property

    Public ReadOnly Property Name() As String
        Get
            Return m_Name
        End Get
    End Property

    Public ReadOnly Property Manufacturer() As String
        Get
            Return m_Manufacturer
        End Get
    End Property

    Public ReadOnly Property ProtectedFlag() As Boolean
        Get
            Return m_ProtectedFlag
        End Get
    End Property

    Public ReadOnly Property VersionNumber() As Long

        Get
            Return m_VersionNumber
        End Get
    End Property

    Public Function GetAddinWrapper() As clsAddinWrapper
        Dim addinw As clsAddinWrapper = Nothing

        ' Lookup errors are reported and swallowed, so callers get Nothing instead of an
        ' exception.
        Try
            addinw = PWPO.GetAddinWrapper(Id)
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
        Return addinw
    End Function

End Class
End Namespace
