Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Xml
Imports DotNetMagic.Core
Imports DotNetMagic.Docking
Imports QuaneVel.LanguageManagement
Imports QuaneVel.PWCommon
Imports JALREFEN
Imports JALREFEN.Enumerations
Imports JALREFEN.EventArgs
Imports JALREFEN.Interfaces
Imports PWUtil5

Namespace QuaneVel
    ' *** Class clsProfileCollection holds all profiles
    Public Class clsProfileCollection
        Inherits PWUtil5.clsPWBase

        ' PQ-Project root node tag "Profile Data"
        Private Const CPROJDATANODE As String = "PWProjectData"
        ' pq-project root node attribute "FormatVersion"
        Private Const CFORMATVERSIONATTR As String = "FormatVersion"
        ' current project data version (for saving)
        Private Const CCURPROJDATAVERSION As String = "1.0"
        ' the default profile name 
        Private Const CDEFAULTPROFILENAME As String = ""

        ' delegate definition for CreateProjectData
        Private Delegate Function CreateProjectDataDelegate() As String

        ' this is our current profile data format version (only valid, if project data has been loaded)
        Private m_FormatVersion As clsVersion
        ' collection of profiles
        Private m_ProfileCol As clsCollection
        Private m_bChanged As Boolean = False
        ' currently active profile
        Private m_CurProfile As clsProfile
        ' current MDI Profile in use, if not TabbedMDI, Nothing else
        Private m_ClassicMDIProfile As clsProfile
        Private m_CurTabbedXML As String
        Private m_CurClassicXML As String

        Private m_LoadActionCallbackCol As List(Of IQuaneVelAsyncActionProvider)
        Private m_LoadActionReference As String

        Private m_ProfileConnectHelper As clsProfileConnectHelper
        Private m_ProfileLayoutHelper As clsProfileLayoutHelper

        Private m_DataItem As IQuaneVelPersistentDataItem = Nothing

        ' Is profile support available
        Private m_ProfileSupport As Boolean = True

#Region "public members"

        Public Sub New(exclusiveaddinmode As Boolean, seamlessmode As Boolean)

            ' Init must run first, because profile lookups and the version check rely on the
            ' collection and version it creates.
            Init()
            m_LoadActionCallbackCol = New List(Of IQuaneVelAsyncActionProvider)
            ' At first, register the internal profile helper classes and then the
            ' external extensions.
            ' In normal application mode, the profile helper classes will do the load/save action.
            ' In addin/seamless mode the derived classes will get the chance to extend the profile mechanism

            m_ProfileConnectHelper = New clsProfileConnectHelper(True)
            ' These two instances are kept for direct use and disposal. Separate instances are
            ' registered as load action providers below.
            m_ProfileLayoutHelper = New clsProfileLayoutHelper(True)

            ' register the internal IQuaneVelAsyncActionProvider implementation (=extend the actions in "connect" procedure)
            m_LoadActionCallbackCol.Add(New clsProfileConnectHelper(False))

            ' register the internal IQuaneVelAsyncActionProvider implementation (=extend the actions in "layout" procedure)
            m_LoadActionCallbackCol.Add(New clsProfileLayoutHelper(False))


            ' no profiles in exclusive addin mode and confirmed workspace layout 
            m_ProfileSupport = Not (exclusiveaddinmode And seamlessmode)


            ' we have to get informed about changes
            AddHandler PWDB.BeforeSaveEvent, AddressOf PWDB_BeforeSaveEvent
            AddHandler PWDB.UpdatedEvent, AddressOf PWDB_UpdatedEvent

            ' Completes asynchronously in PWDB_AddPersistentObject. Until then m_DataItem is
            ' Nothing and saves write nothing.
            PWDB.BeginAddPersistentObject(Me, AddressOf PWDB_AddPersistentObject, Nothing)
        End Sub


        Protected Overrides Function Dispose(disposing As Boolean) As Boolean

            If disposing Then

                Try

                    ' After the first Dispose the helpers are Nothing, so a repeated call skips
                    ' disposal and handler removal.
                    If (Not m_ProfileConnectHelper Is Nothing) Then
                        m_ProfileConnectHelper.Dispose()
                        m_ProfileLayoutHelper.Dispose()

                        ' release all extensions
                        For Each obj In m_LoadActionCallbackCol
                            TryCast(obj, IDisposable)?.Dispose()
                        Next

                        ' These must match the handlers added in the constructor, or this instance
                        ' stays referenced by PWDB's events.
                        RemoveHandler PWDB.UpdatedEvent, AddressOf PWDB_UpdatedEvent
                        RemoveHandler PWDB.BeforeSaveEvent, AddressOf PWDB_BeforeSaveEvent
                    End If
                Catch ex As Exception
                    PWDebug.ShowException(ex)
                End Try
            End If
            ' These references are cleared whether or not disposing is True.
            m_ProfileLayoutHelper = Nothing
            m_ProfileConnectHelper = Nothing
            m_LoadActionCallbackCol = Nothing

            m_ProfileCol = Nothing


            m_DataItem = Nothing
            Dispose = MyBase.Dispose(disposing)
        End Function

        ' adds a new profile; returns reference on new profile, or nothing, if error
        Public Function Add(ByVal ProfileName As String) As clsProfile

            Dim curProfile As clsProfile

            Try
                Call PWDebug.TraceIn()
                curProfile = CType(m_ProfileCol.Item(ProfileName), clsProfile)
                ' The default profile is never added here. It is only created by ReadProjectData
                ' or by saving. For an existing or default name the result is Nothing.
                If ((curProfile Is Nothing) And Not IsDefaultProfile(ProfileName)) Then 'avoid to add default profile again, if not loaded
                    curProfile = New clsProfile
                    curProfile.Name = ProfileName
                    m_ProfileCol.Add(curProfile, curProfile.Name)
                    TriggerChange()
                    Add = curProfile
                Else
                    Add = Nothing
                End If
            Catch ex As Exception
                PWDebug.ShowException(ex)
                Add = Nothing
            End Try
        End Function

        ' returns an individual profile item; returns Nothing, if error
        Public Function Item(ByVal index As Integer) As clsProfile
            ' Index is 1-based, matching the loops in this class.
            Item = CType(m_ProfileCol.Item(index), clsProfile)
        End Function

        ' returns an individual profile item; returns Nothing, if error
        Public Function Item(ByVal ProfileName As String) As clsProfile
            Item = CType(m_ProfileCol.Item(ProfileName), clsProfile)
        End Function

        ' returns the number of valid profile items
        Public ReadOnly Property Count() As Long
            Get
                ' Includes the default profile once it has been read or saved.
                Count = m_ProfileCol.Count
            End Get
        End Property

        ' returns the number of valid profile items except the default profile item
        Public ReadOnly Property NonDefaultProfilesCount() As Integer
            Get
                Dim nCount As Integer = 0
                ' The collection is 1-based. Count includes the default profile, which is skipped
                ' here.
                For index As Integer = 1 To CInt(Count)
                    If (Not IsDefaultProfile(Item(index).Name)) Then
                        nCount += 1
                    End If
                Next
                Return nCount
            End Get
        End Property

        ' renames an existing profile; returns True, if successful, False on error
        Public Function Rename(ByVal OldProfileName As String, ByVal NewProfileName As String) As Boolean
            Dim curIndex As Integer
            Dim curProfile As clsProfile

            Try
                Call PWDebug.TraceIn()
                With m_ProfileCol
                    For curIndex = 1 To .Count
                        curProfile = CType(.Item(curIndex), clsProfile)
                        ' Names are matched case-insensitively. Only the first match is renamed.
                        If (String.Compare(curProfile.Name, OldProfileName, True) = 0) Then
                            ' danger! we have to move the item (compliant with the m_ProfileCol)
                            .Remove(curIndex)
                            curProfile.Name = NewProfileName
                            If (.Count >= curIndex) Then
                                .Add(curProfile, curProfile.Name, curIndex)
                            Else
                                .Add(curProfile, curProfile.Name)
                            End If
                            TriggerChange()
                            Return True
                        End If
                    Next
                End With
                Rename = False
            Catch ex As Exception
                PWDebug.ShowException(ex)
                Rename = False
            End Try
        End Function

        ' Returns True, if the profile has the default name, else result False.
        ' Not part of the collection
        Public Shared Function IsDefaultProfile(ByVal ProfileName As String) As Boolean
            Return (ProfileName = CDEFAULTPROFILENAME)
        End Function

        ' removes a profile; returns True, if successful, False on error
        Public Function Remove(ByVal ProfileName As String) As Boolean
            Dim RetVal As Boolean = False

            Try
                Call PWDebug.TraceIn()
                If m_ProfileCol.Remove(ProfileName) Then
                    TriggerChange()
                    RetVal = True
                End If
                Call PWDebug.TraceOut()
            Catch ex As Exception
                PWDebug.ShowException(ex)
            End Try

            Remove = RetVal
        End Function

        ' ***** properties

        ' returns current profile (Default)
        Public ReadOnly Property CurrentProfile() As clsProfile
            Get
                Return m_CurProfile
            End Get
        End Property

        ''' <summary>
        ''' Topmost and maximized names are cleared even on a passed-in profile, so stale values are
        ''' never applied.
        ''' </summary>
        Public Function InitClassicMDIProfile(Optional ByVal profile As clsProfile = Nothing) As clsProfile
            If Not profile Is Nothing Then
                m_ClassicMDIProfile = profile
            Else
                m_ClassicMDIProfile = New clsProfile
            End If
            ' Set no MDI Child topmost
            m_ClassicMDIProfile.TopMostUniqueName = ""
            ' Set no MDI Children maximized
            m_ClassicMDIProfile.MaximizedUniqueName = ""
            Return m_ClassicMDIProfile
        End Function
        ' returns current classic MDI profile, or Nothing
        Public ReadOnly Property ClassicMDIProfile() As clsProfile
            Get
                Return m_ClassicMDIProfile
            End Get
        End Property

        Public Sub ReleaseClassicMDIProfile()
            Dim ChildFrm As frmPWStdForm
            If Not m_ClassicMDIProfile Is Nothing Then
                Dim OpenPWWinCol As ReadOnlyCollection(Of IQuaneVelWindow) = PWPO.WindowCollection
                For Each PWWin As IQuaneVelWindow In OpenPWWinCol
                    If TypeOf PWWin Is frmPWStdForm Then
                        ChildFrm = CType(PWWin, frmPWStdForm)
                        If ChildFrm.CurrentPWWinStyle = frmPWStdForm.PWWinStyle.pwsClassicMDI Then
                            ' ElseIf makes maximizing win when one window is named both maximized
                            ' and topmost.
                            If ChildFrm.UniqueName = m_ClassicMDIProfile.MaximizedUniqueName Then
                                ChildFrm.MDIChild.WindowState = System.Windows.Forms.FormWindowState.Maximized
                            ElseIf ChildFrm.UniqueName = m_ClassicMDIProfile.TopMostUniqueName Then
                                MainForm.ActivateMDIChild1(ChildFrm.MDIChild)
                            End If
                        End If
                    End If
                Next PWWin
            End If
            ' The profile is cleared even when there were no classic MDI children to update.
            m_ClassicMDIProfile = Nothing
        End Sub

        ' Open add/modify profile dialog and dialog is Ok
        Public Sub OpenAddModifyProfileDlg()

            Dim ProfileName As String
            Dim profile As clsProfile
            Dim dlgOK As Boolean

            Try
                Call PWDebug.TraceIn()
                ProfileName = ""
                Dim dlg As New frmProfile(ProfileDialogType.prfdAddModify)
                dlgOK = dlg.ShowProfileDialog(ProfileName)
                dlg.Dispose()
                If dlgOK Then
                    profile = CType(m_ProfileCol.Item(ProfileName), clsProfile)
                    If profile Is Nothing Then
                        profile = Add(ProfileName)
                    End If
                    ' An existing profile of the chosen name is overwritten with the current
                    ' layout.
                    profile.CaptureProfile()
                End If
                PWDebug.TraceOut()
            Catch ex As Exception
                PWDebug.ShowException(ex)
            End Try
        End Sub

        ' Open load profile dialog and load selected profile
        Public Sub OpenLoadProfileDlg()

            Dim ProfileName As String
            Dim dlgOK As Boolean

            Try
                Call PWDebug.TraceIn()
                ProfileName = ""
                Dim dlg As New frmProfile(ProfileDialogType.prfdLoad)
                dlgOK = dlg.ShowProfileDialog(ProfileName)
                dlg.Dispose()
                ' Load Profile
                If dlgOK Then
                    LoadProfile(ProfileName)
                End If
                PWDebug.TraceOut()
            Catch ex As Exception
                PWDebug.ShowException(ex)
            End Try
        End Sub

        Public Function LoadProfile(ByVal ProfileName As String, Optional ByRef loaderrefid As String = "") As Boolean

            Dim bSuccess As Boolean = False
            Try
                Call PWDebug.TraceIn()
                ' An unknown name leaves the current profile as Nothing and returns False without
                ' a message.
                m_CurProfile = CType(m_ProfileCol.Item(ProfileName), clsProfile)
                If Not m_CurProfile Is Nothing Then ' Load Profile and Start Connect Process
                    ' Each load gets a fresh reference, passed back through loaderrefid so the
                    ' caller can identify this async action.
                    m_LoadActionReference = clsGuid.GetGuid(False)
                    ' Output the reference to the caller
                    loaderrefid = m_LoadActionReference

                    ' try to execute
                    If m_LoadActionCallbackCol.Count > 0 Then

                        ' A Nothing result means the async action could not be started. True only
                        ' means it started, not that loading finished.
                        If PWPOUiKernel.BeginStartAsyncAction(m_LoadActionReference, MainLanguage.GetString("Profiles", "LoadProfileTitle", "Lade Profil"), New ReadOnlyCollection(Of IQuaneVelAsyncActionProvider)(m_LoadActionCallbackCol), Nothing, Nothing) Is Nothing Then
                            ShowMessage(MSG_CANNOT_START_PROFILE_LOAD, JALREFEN.Enumerations.QuaneVelEnumMessageTypes.ID_MSG_CRITICAL)
                        Else
                            bSuccess = True
                        End If
                    Else
                        ShowMessage(MSG_PROFILE_LOAD_DEACTIVATED, JALREFEN.Enumerations.QuaneVelEnumMessageTypes.ID_MSG_CRITICAL)
                    End If
                End If
                PWDebug.TraceOut()
            Catch ex As Exception
                PWDebug.ShowException(ex)
            End Try
            Return bSuccess
        End Function

        ' Open rename/delete profile dialog
        Public Sub OpenRenameDeleteProfileDlg()

            Dim ProfileName As String    ' selected profile name 

            Try
                Call PWDebug.TraceIn()
                ProfileName = ""
                Dim dlg As New frmProfile(ProfileDialogType.prfdRenameDelete)
                ' open rename/delete profile dialog
                dlg.ShowProfileDialog(ProfileName)
                dlg.Dispose()

                PWDebug.TraceOut()
            Catch ex As Exception
                PWDebug.ShowException(ex)
            End Try
        End Sub

        ' returns True, if loaded project data is from "unknown" future Add-in version; else result False
        Public ReadOnly Property IsInvalidProjectData() As Boolean
            Get
                If Not m_FormatVersion Is Nothing Then
                    ' Major 0 is the "0" version set by Init. It means no data has been read yet,
                    ' so it counts as valid. A version of Nothing, left by a failed or rootless
                    ' read, always counts as invalid.
                    Return (Not m_FormatVersion.IsSupportable(CCURPROJDATAVERSION) And (m_FormatVersion.Major <> 0))
                Else
                    Return True
                End If
            End Get
        End Property

#End Region

#Region "internal members"

        ' Capture current maximized and topmost MDI layout
        Public Sub CaptureMDILayout()
            ' Only the XML for the current MDI mode is updated. The other string keeps its earlier
            ' value, or "" from Init.
            If MainForm.TabbedMDI Then
                m_CurTabbedXML = clsProfile.CaptureTabbedLayout
            Else
                m_CurClassicXML = clsProfile.CaptureClassicMDILayout
            End If
        End Sub

        ' Restore current maximized and topmost MDI layout
        Public Sub RestoreMDILayout()
            ' The mode is checked again here. If it changed since the capture, the string restored
            ' is one captured in the other mode or left by Init.
            If MainForm.TabbedMDI Then
                clsProfile.RestoreTabbedLayout(m_CurTabbedXML)
            Else
                ' A fresh classic profile is created and filled here. The maximize and activate
                ' steps wait until ReleaseClassicMDIProfile.
                ProfileCol.InitClassicMDIProfile().PreRestoreClassicMDILayout(m_CurClassicXML)
            End If
        End Sub


        ' **** triggers open project change
        Private Sub TriggerChange()
            ' Each change notification gets a new reference id.
            SOLRIREL.Project.BeginTriggerProjectChange(clsGuid.GetGuid(False), Nothing, Nothing)
        End Sub


#End Region

#Region "private members"

        Private Sub Init()
            ' Version "0" marks "no project data read". IsInvalidProjectData treats it as valid.
            m_FormatVersion = New clsVersion("0")
            m_ProfileCol = New clsCollection
            m_CurProfile = Nothing
            m_ClassicMDIProfile = Nothing

            m_CurTabbedXML = ""
            m_CurClassicXML = ""
        End Sub

        Private Function ReadProjectData(ByVal data As String) As Boolean
            Try
                Call PWDebug.TraceIn()
                ' load project data into XML Doc
                Dim xmlDoc As XmlDocument = New XmlDocument()
                ' Null or empty data leaves the Init state untouched: version "0" and no profiles.
                ' The result is still True.
                If Not String.IsNullOrEmpty(data) Then

                    ' reset the format version number
                    m_FormatVersion = Nothing

                    ' load data
                    Try

                        ' Malformed XML returns False with m_FormatVersion already Nothing, so
                        ' IsInvalidProjectData reports True afterwards.
                        xmlDoc.Load(New StringReader(data))

                    Catch
                        ' syntax error reading XML-formatted data
                        Return False
                    End Try

                    ' get our root node; there should be at most one
                    Dim xmlNodeList As XmlNodeList = xmlDoc.GetElementsByTagName(CPROJDATANODE)
                    ' With zero or several root nodes nothing is read and True is returned.
                    ' m_FormatVersion stays Nothing, so IsInvalidProjectData then reports True.
                    If xmlNodeList.Count = 1 Then

                        Dim xmlListNode As XmlNode = xmlNodeList.Item(0)

                        ' read format version; should match version 
                        Try
                            ' If the attribute is missing, xmlAttr is Nothing. The resulting
                            ' exception lands in the Catch below, which clears the version and
                            ' returns False.
                            Dim xmlAttr = xmlListNode.Attributes(CFORMATVERSIONATTR)
                            m_FormatVersion = New clsVersion(xmlAttr.Value)

                            ' don't support data from future add-in versions
                            If IsInvalidProjectData Then
                                ' we are a prior version subject to data corruption
                                Return False
                            End If

                        Catch
                            m_FormatVersion = Nothing
                            Return False ' format version attribute not available
                        End Try

                        ' read child nodes and create profiles
                        For Each xmlListNode In xmlListNode.ChildNodes
                            Dim curProfile As clsProfile

                            curProfile = New clsProfile()

                            curProfile.ReadProfileXML(xmlListNode)
                            m_ProfileCol.Add(curProfile, curProfile.Name)
                            ' Get default profile
                            If IsDefaultProfile(curProfile.Name) Then
                                m_CurProfile = curProfile
                            End If
                        Next
                    End If
                End If
                Call PWDebug.TraceOut()

            Catch ex As Exception
                PWDebug.ShowException(ex)
                Return False
            End Try
            Return True
        End Function

        Private Function CreateProjectData() As String
            If MainForm.InvokeRequired Then
                ' Capturing profiles reads window state, so a call from a non-UI thread is
                ' marshalled to the main form's thread. The result comes back through the same
                ' function.
                Return CStr(MainForm.Invoke(New CreateProjectDataDelegate(AddressOf Me.CreateProjectData)))
            Else

                Try


                    Call PWDebug.TraceIn()

                    ' create a string writer
                    Dim stringWriter As New StringWriter()

                    ' create XmlTextWriter on string writer
                    Dim xmlWriter As New XmlTextWriter(stringWriter)

                    ' ** start XML document for profile data
                    xmlWriter.WriteStartDocument()

                    ' start root node for profile collection
                    xmlWriter.WriteStartElement(CPROJDATANODE)

                    ' write format version
                    xmlWriter.WriteAttributeString(CFORMATVERSIONATTR, CCURPROJDATAVERSION)

                    ' Is profile support available
                    If m_ProfileSupport Then
                        ' create data entry for "Default" profile
                        Dim defProfile As clsProfile = CType(m_ProfileCol.Item(""), clsProfile)
                        ' The default profile is created on the first save if absent. It is
                        ' recaptured on every save, so it always holds the layout at save time.
                        If defProfile Is Nothing Then
                            defProfile = New clsProfile()
                            defProfile.Name = ""
                            m_ProfileCol.Add(defProfile, defProfile.Name)
                        End If
                        defProfile.CaptureProfile()
                    Else
                        ' Create empty default profile
                        m_ProfileCol = New clsCollection
                        ' The collection was just replaced, so only this empty default profile is
                        ' written. Any user profiles are dropped from the saved data and from
                        ' memory.
                        Dim defProfile As New clsProfile()
                        defProfile.Name = ""
                        defProfile.SetEmptyProfile()
                        m_ProfileCol.Add(defProfile, defProfile.Name)
                    End If

                    For Each curProfile As clsProfile In m_ProfileCol
                        ' save profiles
                        curProfile.WriteProfileXML(xmlWriter)
                    Next
                    ' ** end profile data
                    xmlWriter.WriteEndElement()
                    xmlWriter.WriteEndDocument()

                    ' after saving data we set the format version to the current version
                    m_FormatVersion = New clsVersion(CCURPROJDATAVERSION)

                    Return stringWriter.ToString

                Catch ex As Exception
                    PWDebug.ShowException(ex)
                    ' This Nothing becomes the data item's value in PWDB_BeforeSaveEvent. A later
                    ' reload then finds no data.
                    Return Nothing
                End Try
            End If

        End Function

#End Region

#Region "auxillary function for persistent data"

        ' part of IQuaneVelPersistentDataDescriptor implementation
        Protected Overrides ReadOnly Property IQuaneVelDescriptor_id() As String
            Get
                ' The persistent data item is registered under this id. Changing it separates the
                ' class from data stored under the old id.
                Return "{EBC6F0D3-65AD-491F-8802-6C7B88BBE010}"
            End Get
        End Property

        ' part of IQuaneVelPersistentDataDescriptor implementation
        Protected Overrides ReadOnly Property IQuaneVelDescriptor_ObjectTyp() As QuaneVelEnumObjectTyp
            Get
                Return QuaneVelEnumObjectTyp.ID_PERSISTENTDATA
            End Get
        End Property

#End Region

        Private Sub PWDB_AddPersistentObject(result As IAsyncResult)
            Try
                Call PWDebug.TraceIn()
                m_DataItem = PWDB.EndAddPersistentObject(result)
                ' Init runs before reading so profiles from the stored data are not added on top
                ' of existing ones.
                Init()
                ReadProjectData(CStr(m_DataItem.Value))
                Call PWDebug.TraceOut()
            Catch ex As Exception
                PWDebug.ShowException(ex)
            End Try
        End Sub


        Private Sub PWDB_UpdatedEvent(src As Object, e As JALREFEN.EventArgs.QuaneVelEventActionBaseArgs)
            Try
                Call PWDebug.TraceIn()
                ' just reload the data and set changed to false
                Init()
                ReadProjectData(CStr(m_DataItem.Value))
                Call PWDebug.TraceOut()
            Catch ex As Exception
                PWDebug.ShowException(ex)
            End Try
        End Sub

        ' we are only added, if a project has been saved 
        ' but WE are only called, if the project data is about to be saved again
        Private Sub PWDB_BeforeSaveEvent(sender As Object, ev As JALREFEN.EventArgs.QuaneVelEventBaseArgs)
            Try
                Call PWDebug.TraceIn()
                ' Nothing is written until the add callback has supplied the data item.
                If Not m_DataItem Is Nothing Then
                    m_DataItem.Value = CreateProjectData()
                End If
                Call PWDebug.TraceOut()
            Catch ex As Exception
                PWDebug.ShowException(ex)
            End Try
        End Sub

    End Class
End Namespace
