' Loads the description of one entry point from the registry, reading values under the EntryPoints
' key of the local machine in the subkey named by the id passed in. The constructor reads every
' value once, and the properties only expose what was read; Name is the one property that can be
' changed later. A missing name, ADDIN or UITYPE value, or an ADDIN id not found in
' modGlobalVariables.ADDINCol, is reported through PWDebug.ShowError and clears Valid. The add-in
' collection must be filled before an instance is created, because Manufacturer is copied from the
' matching add-in.
Imports QuaneVel
Imports JALREFEN.Enumerations
Imports PWUtil5
Imports Microsoft.Win32

Namespace QuaneVel
Public Class clsEntryPointDesc

    ''' <summary>
    ''' Starts False, but the constructor sets it True at once; only the checks for name, ADDIN,
    ''' add-in lookup and UITYPE set it back to False.
    ''' </summary>
    Private m_Valid As Boolean = False
    Private m_Id As String = ""
    Private m_Name As String
    Private m_AddinId As String = ""
    Private m_UiTyp As JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType = Nothing
    Private m_UiTypInfo As String
    Private m_Template As String = ""
    Private m_EpaProfile As String = ""
    Private m_WindowType As String = ""
    Private m_Manufacturer As String = ""

    Public Sub New(ByVal id As String)
        m_Id = id
        m_Valid = True

        '# Namen ermitteln
        m_Name = clsRegistry.GetRegValue(Registry.LocalMachine, QuaneVelSystemInformation.LocalMachineRegistryPath & "\EntryPoints", id, "", "")
        ' An empty result counts as missing, and the constructor goes on reading the remaining
        ' values, so a single construction reports every problem it meets.
        If m_Name = "" Then
            PWDebug.ShowError(PWPO, "EPA: " & id & ": mandatory value @ not found!")
            m_Valid = False
        End If

        '# AddinID ermitteln
        m_AddinId = clsRegistry.GetRegValue(Registry.LocalMachine, QuaneVelSystemInformation.LocalMachineRegistryPath & "\EntryPoints", id, "ADDIN", "")
        If m_AddinId = "" Then
            PWDebug.ShowError(PWPO, "EPA: " & id & ": mandatory value ADDIN not found!")
            m_Valid = False
        Else
            Dim found As Boolean = False
            ' Linear search of the loaded add-ins, where the first match wins; Manufacturer stays
            ' empty unless a wrapper whose AddinDesc.Id equals the ADDIN value is found.
            For Each addinwrapper As clsAddinWrapper In modGlobalVariables.ADDINCol
                If addinwrapper.AddinDesc.Id = AddinId Then
                    found = True
                    m_Manufacturer = addinwrapper.AddinDesc.Manufacturer
                    Exit For
                End If
            Next
            If Not found Then
                PWDebug.ShowError(PWPO, "EPA: " & id & ": Addin not available!")
                m_Valid = False
            End If
        End If

        '# User Interface ermitteln
        Dim lngUiTyp As String = clsRegistry.GetRegValue(Registry.LocalMachine, QuaneVelSystemInformation.LocalMachineRegistryPath &
                                                       "\EntryPoints", id, "UITYPE", "")
        ' Val of an empty string is 0, so after this report the conversion below sets m_UiTyp to 0
        ' without raising.
        If lngUiTyp = "" Then
            PWDebug.ShowError(PWPO, "EPA: " & id & ": mandatory value UITYPE not found!")
            m_Valid = False
        End If
        Try
            ' Val reads the leading number and ignores the rest, so "12abc" gives 12 and "abc"
            ' gives 0; only a value too large for Integer makes CInt throw and reach the Catch.
            m_UiTyp = CInt(Val(lngUiTyp))
        Catch ex As Exception
            PWDebug.ShowError(PWPO, "EPA: " & id & ": mandatory value UITYPE invalid!")
            m_Valid = False
        End Try

        '# Informationen zum UserInterface vorbereiten
        m_UiTypInfo = clsRegistry.GetRegValue(Registry.LocalMachine, QuaneVelSystemInformation.LocalMachineRegistryPath &
                                             "\EntryPoints", id, "CONFIGSTRING", "")

        '# Template auslesen
        m_Template = clsRegistry.GetRegValue(Registry.LocalMachine, QuaneVelSystemInformation.LocalMachineRegistryPath &
                                             "\EntryPoints", id, "TEMPLATE", "")
        m_EpaProfile = clsRegistry.GetRegValue(Registry.LocalMachine, QuaneVelSystemInformation.LocalMachineRegistryPath &
                                                     "\EntryPoints", id, "EPAPROFILE", "")

        ' This case is only reported: a profile without a template does not clear Valid, and both
        ' values are kept as read.
        If (m_Template = "") And (m_EpaProfile <> "") Then
            PWDebug.ShowError(PWPO, "EPA: " & id & ": Profile not allowed without template!")
        End If

        '# WindowType ermitteln (Liste oder Baum)
        m_WindowType = clsRegistry.GetRegValue(Registry.LocalMachine, QuaneVelSystemInformation.LocalMachineRegistryPath &
                                                     "\EntryPoints", id, "WINDOWTYPE", "")
    End Sub

    Public ReadOnly Property Id As String
        Get
            Id = m_Id
        End Get
    End Property

    ''' <summary>
    ''' The only member that can be changed after construction; every other property is read-only.
    ''' </summary>
    Public Property Name() As String
        Get
            Name = m_Name
        End Get
        Set(ByVal vData As String)
            m_Name = vData
        End Set
    End Property

    Public ReadOnly Property AddinId() As String
        Get
            AddinId = m_AddinId
        End Get
    End Property

    Public ReadOnly Property UiTyp() As JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType
        Get
            UiTyp = m_UiTyp
        End Get
    End Property

    Public ReadOnly Property UiTypInfo() As String
        Get
            UiTypInfo = m_UiTypInfo
        End Get
    End Property

    Public ReadOnly Property Template() As String
        Get
            Template = m_Template
        End Get
    End Property

    Public ReadOnly Property EpaProfile() As String
        Get
            EpaProfile = m_EpaProfile
        End Get
    End Property

    Public ReadOnly Property WindowType() As String
        Get
            WindowType = m_WindowType
        End Get
    End Property

    Public ReadOnly Property Manufacturer() As String
        Get
            Manufacturer = m_Manufacturer
        End Get
    End Property

    Public ReadOnly Property Valid() As Boolean
        Get
            Valid = m_Valid
        End Get
    End Property
End Class
End Namespace
