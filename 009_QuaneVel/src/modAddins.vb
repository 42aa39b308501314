' Discovers and loads add-ins registered under the local machine key. GetAddinDescriptions builds
' a collection of add-in descriptions once and caches it: system add-ins come from the PWADDIN
' section, and vendor add-ins come from VENDORADDINS, filtered by version and deduplicated by Id.
' LoadAddin takes one description, creates its kernel object, initialises it and adds a wrapper to
' ADDINCol. An add-in whose initialisation returns no handle is set to State 0 in the registry.
Option Explicit On

Imports JALREFEN
Imports JALREFEN.Interfaces
Imports JALREFEN.Intern
Imports JALREFEN.Enumerations
Imports PWUtil5
Imports PWUtil5.modFile
Imports PWUtil5.PWDebug
Imports Microsoft.Win32

Namespace QuaneVel
Module modAddins

    ''' <summary>
    ''' Built on the first GetAddinDescriptions call and returned unchanged afterwards, so later
    ''' registry changes are not read.
    ''' </summary>
    Private m_AddinDescCol As clsCollection = Nothing
    Friend Function LoadAddin(ByVal addindesc As clsAddinDesc) As clsAddinWrapper
        Dim initialised As Boolean

        Dim addwrap As clsAddinWrapper = Nothing
        ' The object is created from the registry entry and cast to the kernel interface; a
        ' Nothing result skips everything, and the function returns Nothing.
        Dim addinobj As IQuaneVelAddinKernel = CType(LoadObjectByReg(addindesc.RegBasePath, addindesc.RegSection, "IQuaneVelAddinKernel"), IQuaneVelAddinKernel)
        If Not (addinobj Is Nothing) Then
            Dim asy As IAsyncResult = addinobj.BeginInitialise(PWPO, Nothing, Nothing)
            If Not (asy Is Nothing) Then
                ' EndInitialise waits for the asynchronous start. Only a True result gets a
                ' wrapper registered in ADDINCol, but the language is sent either way.
                initialised = addinobj.EndInitialise(asy)
                If initialised Then
                    addwrap = New clsAddinWrapper(addinobj, addindesc)
                    ADDINCol.Add(addwrap)
                End If
                addinobj.BeginSetLanguage(MainLanguage.SelectedLCID, Nothing, Nothing)
            Else
                'Check if addin is enabled for QuaneVel 5.0
                Dim obj As Object = clsRegistry.GetRegValue(Microsoft.Win32.Registry.LocalMachine, addindesc.RegBasePath, "PWADDIN_SETTINGS", addindesc.RegSection, Nothing)
                If obj Is Nothing Then
                    obj = clsRegistry.GetRegValue(Microsoft.Win32.Registry.LocalMachine, addindesc.RegBasePath, addindesc.RegSection, "State", -1)
                End If
                ' When the state is 1, the user is warned with the add-in's display name, which is
                ' its section default value or "PWADDIN\" plus the section, and State is written
                ' as 0.
                If obj = 1 Then
                    Dim s As String = CStr(clsRegistry.GetRegValue(Microsoft.Win32.Registry.LocalMachine, addindesc.RegBasePath, addindesc.RegSection, "", ""))
                    If s = "" Then
                        s = "PWADDIN\" & addindesc.RegSection
                    End If
                    ShowMessage(MSG_ADDIN_DISABLE, QuaneVelEnumMessageTypes.ID_MSG_CRITICAL, 0, s)
                    clsRegistry.SetRegValue(Microsoft.Win32.Registry.LocalMachine, addindesc.RegBasePath, addindesc.RegSection, "State", 0)
                End If
            End If
        End If
        Return addwrap
    End Function

    Friend Function GetAddinDescriptions() As clsCollection
        GetAddinDescriptions = Nothing
        If m_AddinDescCol Is Nothing Then
            m_AddinDescCol = New clsCollection
            Dim MainKey As String = QuaneVelSystemInformation.LocalMachineRegistryPath
            ' Each section under PWADDIN becomes a system description with version 0, keyed by its
            ' Id; a missing key yields an empty collection.
            Dim SystemAddins As Microsoft.VisualBasic.Collection = clsRegistry.EnumerateSections(Microsoft.Win32.Registry.LocalMachine, MainKey & "PWADDIN")
            If SystemAddins Is Nothing Then
                SystemAddins = New Microsoft.VisualBasic.Collection
            End If
            For i As Integer = 1 To SystemAddins.Count
                Dim systemAddDesc As New clsAddinDesc(CStr(SystemAddins.Item(i)), MainKey, CStr(SystemAddins.Item(i)), 0, False)
                m_AddinDescCol.Add(systemAddDesc, systemAddDesc.Id, Nothing, Nothing)
            Next


            Dim actVersion As Long
            Dim i1, i2 As Integer
            Dim versionstring As String
            Dim vendID As String
            Dim vendorAddins As Microsoft.VisualBasic.Collection

            MainKey = "Software\QuaneVel\VENDORADDINS"
            vendorAddins = clsRegistry.EnumerateSections(Microsoft.Win32.Registry.LocalMachine, MainKey)
            If vendorAddins Is Nothing Then
                vendorAddins = New Microsoft.VisualBasic.Collection
            End If
            'Version erzeugen, als Ziffernfolge umwandeln
            Dim strArr() As String = "5.0.5.31".Split(CChar("."))
            Dim appVersion As Long = 0
            For i1 = 0 To 3
                If strArr.Length > i1 Then
                    appVersion = CLng(appVersion * 1000 + Val(strArr(i1)))
                Else
                    appVersion = appVersion * 1000
                End If
            Next
            Dim minAddinVersion As Long = 5
            minAddinVersion = minAddinVersion * 1000
            minAddinVersion = minAddinVersion * 1000
            minAddinVersion = minAddinVersion * 1000
            Dim VendorAddDesc As New clsCollection
            For AddinNo As Integer = 1 To vendorAddins.Count
                vendID = CStr(clsRegistry.GetRegValue(Microsoft.Win32.Registry.LocalMachine, MainKey, CStr(vendorAddins.Item(AddinNo)), "Key", vendorAddins.Item(AddinNo)))
                ' The vendor ID comes from the section's Key value, falling back to the section
                ' name; an ID already used by a system add-in is skipped.
                If (m_AddinDescCol.Item(vendID) Is Nothing) Then
                    versionstring = CStr(clsRegistry.GetRegValue(Microsoft.Win32.Registry.LocalMachine, MainKey, CStr(vendorAddins.Item(AddinNo)), "QuaneVelVersion", ""))
                    If versionstring <> "" Then
                        'Version erzeugen, als Ziffernfolge umwandeln
                        actVersion = 0
                        ' Each part is read from versionstring with the same packing. A conversion
                        ' error marks the entry -1, and text still left in versionstring after
                        ' four reads also rejects it.
                        For i2 = 0 To 3
                            Try
                                actVersion = CLng(actVersion * 1000 + Val(clsStringUtil.NextString(versionstring, ".")))
                            Catch
                                actVersion = -1
                                Exit For
                            End Try
                        Next
                        If versionstring <> "" Then
                            actVersion = -1
                        End If
                    Else
                        ' An entry without QuaneVelVersion counts as matching the application.
                        actVersion = appVersion
                    End If
                    If ((actVersion >= minAddinVersion) And (appVersion >= actVersion)) Then
                        Dim vdesc As clsAddinDesc
                        Dim AddCol As Integer
                        ' For a repeated vendor ID only the higher version survives. The older
                        ' entry is removed, while an equal or lower version sets actVersion to -1,
                        ' so it is not added.
                        For AddCol = 1 To VendorAddDesc.Count
                            vdesc = CType(VendorAddDesc.Item(AddCol), clsAddinDesc)
                            If vdesc.Id = vendID Then
                                If actVersion > vdesc.VersionNumber Then
                                    VendorAddDesc.Remove(AddCol)
                                Else
                                    actVersion = -1
                                End If
                                Exit For
                            End If
                        Next
                        If actVersion > 0 Then
                            vdesc = New clsAddinDesc(vendID, MainKey, CStr(vendorAddins.Item(AddinNo)), actVersion, True)
                            VendorAddDesc.Add(vdesc, Nothing, Nothing, Nothing)
                        End If
                    End If
                End If
            Next
            ' Vendor descriptions are added after all system ones, keyed by Id.
            For AddCol As Integer = 1 To VendorAddDesc.Count
                Dim vdesc As clsAddinDesc = CType(VendorAddDesc.Item(AddCol), clsAddinDesc)
                m_AddinDescCol.Add(vdesc, vdesc.Id, Nothing, Nothing)
            Next
        End If

        Return m_AddinDescCol
    End Function

End Module
End Namespace
