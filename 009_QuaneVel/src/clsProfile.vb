Imports Crownwood.DotNetMagic.Controls
Imports Crownwood.DotNetMagic.Docking
Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Xml
Imports JALREFEN.Enumerations
Imports JALREFEN.Interfaces
Imports PWUtil5

Namespace QuaneVel

    ''' <summary>Wrapper Class for all QuaneVel Profile related settings</summary>
    ''' <remarks></remarks>
    Public Class clsProfile
        Inherits clsBase

        ''' <summary>Prefix Names for files saving Profile specific configs</summary>
        ''' <remarks></remarks>
        Private Const CLASSICMDICFGFILE As String = "ClassicMDIConfig.xml"
        ''' <summary>
        ''' These are full file names combined with m_UserDataPath. Each layout kind has one file
        ''' shared by all profiles.
        ''' </summary>
        Private Const TABBEDCFGFILE As String = "TabbedMDIConfig.xml"
        Private Const DOCKINGCFGFILE As String = "DockingConfig.xml"
        Private Const TOOLSTRIPSFILE As String = "ToolStripsConfig.xml"

#Region "XML-Strings"
        ' XML-Names and -Attribute used for storing programm configurations !!!! StringTable shifted to PWUIKernelNames
        ''' <summary>Name of the root XML-node of a profile</summary>
        ''' <remarks></remarks>
        Private Const CPROFILENODE As String = "PWProfile"

        ''' <summary>Name of the classic MDI layout data node of a profile</summary>
        ''' <remarks></remarks>
        Private Const CCLASSICMDILAYOUTNODE As String = "QuaneVelClassicMDILayout"

        ''' <summary>Name of the classic MDI container node of the previous node</summary>
        ''' <remarks></remarks>
        Private Const CCLASSICMDICONFIGNODE As String = "ClassicMDIConfig"

        ''' <summary>Name of a node related to a single MDI window in the classic MDI container node</summary>
        ''' <remarks></remarks>
        Public Const CCLASSICMDIWINDOWNODE As String = "ClassicMDIWindow"

        ''' <summary>Name of the tabbed layout data node of profile</summary>
        ''' <remarks></remarks>
        Private Const CTABBEDLAYOUTNODE As String = "DotNetMagicTabbedLayout"

        ''' <summary>Name of the tabbed layout data container node in the previous node</summary>
        ''' <remarks></remarks>
        Private Const CTABBEDDATANODE As String = "PWTabbedData"

        ''' <summary>Name of a node related to a single MDI window in the tabbed MDI container node</summary>
        ''' <remarks></remarks>
        Private Const CTABBEDMDIWINDOWNODE As String = "TabbedMDIWindow"

        ''' <summary>Name of the docking layout data node of a profile</summary>
        ''' <remarks></remarks>
        Private Const CDOCKINGLAYOUTNODE As String = "DotNetMagicDockingLayout"

        ''' <summary>Name of the docking layout data container node in the previous node</summary>
        ''' <remarks></remarks>
        Private Const CDOCKDATANODE As String = "PWDockingData"

        ''' <summary>Name of the docking window container node in the previous node</summary>
        ''' <remarks></remarks>
        Private Const CDOCKABLEWINDOWSNODE As String = "DockableWindows"

        ''' <summary>Name of a node related to a single docking window in the docking windows container node</summary>
        ''' <remarks></remarks>
        Public Const CDOCKABLEWINDOWNODE As String = "DockableWindow"

        ''' <summary>Name of a node related to a any single child window of MDI window (dynamically added like i.e. CTS widget)</summary>
        ''' <remarks></remarks>
        Public Const CWINDOWNODE As String = "WindowNode"

        ''' <summary>Name of the toolstrip layout data node of a profile</summary>
        ''' <remarks></remarks>
        Private Const CTOOLSTRIPSLAYOUTNODE As String = "QuaneVelToolStripsLayout"

        ''' <summary>Name of the toolstrip layout data container node in the previous node</summary>
        ''' <remarks></remarks>
        Private Const CTOOLSTRIPSCONFIGNODE As String = "ToolStripsConfig"

        ''' <summary>Name of the container node for a single toolstrip panel in the previous node</summary>
        ''' <remarks></remarks>
        Private Const CTOOLSTRIPSPANELNODE As String = "ToolStripPanel"

        ''' <summary>Name of a node related to a single toolstrip in the toolstrip panel node</summary>
        ''' <remarks></remarks>
        Private Const CTOOLSTRIPNODE As String = "ToolStrip"

        ''' <summary>Name of the Projekt-Treenodes profile data node</summary>
        ''' <remarks></remarks>
        Private Const CPROJNODESNODE As String = "ProjNodes"

        ''' <summary>Name of a node realted to a single Projekt-Treenode in the Projekt-Treenodes node</summary>
        ''' <remarks></remarks>
        Public Const CPROJNODENODE As String = "ProjNode"

        ''' <summary>Name of the PWWindows node related to a QuaneVel Window</summary>
        ''' <remarks></remarks>
        Private Const CWINDOWSNODE As String = "PWWindows"

        ''' <summary>Name of a node related to a single DTM window in the PWWindows node</summary>
        ''' <remarks></remarks>
        Public Const CDTMWINDOWNODE As String = "DTMWindow"

        ''' <summary>Name of a node related to a single addin window in the PWWindows node</summary>
        ''' <remarks></remarks>
        Public Const CADDINWINDOWNODE As String = "AddInWindow"

        ''' <summary>Name of a node related to a single project oriented window in the PWWindows node</summary>
        ''' <remarks></remarks>
        Public Const CPWPOWINDOWNODE As String = "PWPOWindow"

        ''' <summary>Name of the addins node related to a QuaneVel addins collection</summary>
        ''' <remarks></remarks>
        Private Const CADDINSNODE As String = "Addins"

        ''' <summary>Name of a node related to a single addin in the Addins node</summary>
        ''' <remarks></remarks>
        Private Const CADDINNODE As String = "Addin"

        ''' <summary>Name of the profile name related to the ProfilesNode</summary>
        ''' <remarks></remarks>
        Private Const CPROFILENAMEATTR As String = "name"

        ''' <summary>Name of the standard MDI type related to the TabbedProfileNode, the ClassicMDINode and the ToolStripsNode</summary>
        ''' <remarks></remarks>
        Private Const CMDITYPEATTR As String = "mdiType"

        ''' <summary>Format version of a node related to the profile node, the classic MDI config data container node, the toolstrip data container node or the Addins node</summary>
        ''' <remarks></remarks>
        Private Const CFORMATVERSIONATTR As String = "FormatVersion"

        ''' <summary>GUID of the QuaneVel window related to the ProjNodeNode, the PWWindowNode or a node within the tabbed layout data container node</summary>
        ''' <remarks></remarks>
        Public Const CUNIQUENAMEATTR As String = "uniqueName"

        ''' <summary>
        ''' Written as "1" for connected project nodes and "0" otherwise.
        ''' </summary>
        Public Const CDTMCONNECTEDATTR As String = "connected"

        ''' <summary>The ID of the source related to a node within the ProjNodesNode or the ProfileWindowsNode</summary>
        ''' <remarks></remarks>
        Public Const CSRCIDATTR As String = "idSource"

        ''' <summary>The UI type of the QuaneVel window related to the ProfileWindowsNode</summary>
        ''' <remarks></remarks>
        Public Const CWINUITYPATTR As String = "uiTyp"

        ''' <summary>The information according to interface support of the QuaneVel window related to the ProfileWindowsNode</summary>
        ''' <remarks></remarks>
        Public Const CWINTYPINFOATTR As String = "typInfo"

        ''' <summary>Size (width X height) of a MDI child window in the ClassicMDINode</summary>
        ''' <remarks></remarks>
        Private Const CSIZEATTR As String = "Size"

        ''' <summary>The Location (left + right) of a MDI child window in the ClassicMDINode</summary>
        ''' <remarks></remarks>
        Private Const CLOCATIONATTR As String = "Location"

        ''' <summary>The WindowState of a MDI child window in the ClassicMDINode</summary>
        ''' <remarks></remarks>
        Private Const CSTATEATTR As String = "State"

        ''' <summary>The MDIParent TopMost property of a MDIChild Windows in the ClassicMDINode</summary>
        ''' <remarks></remarks>
        Private Const CTOPMOSTATTR As String = "isTopMost"

        ''' <summary>The alignment of a ToolStrip related to tat ToolStipsNode</summary>
        ''' <remarks></remarks>
        Private Const CALIGNMENTATTR As String = "Alignment"

        ''' <summary>The row of a ToolStrip related to the ToolStipsNode</summary>
        ''' <remarks></remarks>
        Private Const CROWATTR As String = "Row"

        ''' <summary>The position of a ToolStrip related to the ToolStipsNode</summary>
        ''' <remarks></remarks>
        Private Const CPOSITIONATTR As String = "Position"

        ''' <summary>The visibility of a ToolStrip related to the ToolStipsNode</summary>
        ''' <remarks></remarks>
        Private Const CVISIBLEATTR As String = "Visible"


        ''' <summary>The profile information of an addin related to an addin node within the AddinsNode</summary>
        ''' <remarks></remarks>
        Private Const CPROFILEINFOATTR As String = "ProfileInformation"

#End Region

#Region "XML-Values"
        ' Values used in XML-file     ' StringTable shifted to PWUIKernelNames
        ' Alignment of ToolStrips
        Private Const CALIGNTOPVAL As String = "Top"
        ''' <summary>
        ''' These strings must match the Select Case in LoadToolStripData, or the panel alignment is
        ''' not recognised.
        ''' </summary>
        Private Const CALIGNBOTTOMVAL As String = "Bottom"
        Private Const CALIGNLEFTVAL As String = "Left"
        Private Const CALIGNRIGHTVAL As String = "Right"
#End Region

#Region "format & version"
        ' Format version of stored data
        Private Const CCURPROFILEVERSION As String = "1.4"
        ''' <summary>
        ''' Each section is checked against its own version below. Raising one version affects only
        ''' the section whose reader compares against it.
        ''' </summary>
        Private Const CCURCLASSICDATAVERSION As String = "1.1"
        Private Const CCURTABBEDDATAVERSION As String = "1.1"
        Private Const CCURDOCKDATAVERSION As String = "1.1"
        Private Const CCURSTRIPDATAVERSION As String = "1.0"
        Private Const CCURADDINSDATAVERSION As String = "1.0"
#End Region

#Region "Classic MDI Window related"
        ''' <summary>UniqueName of the classic MDI window restored as topmost window</summary>
        ''' <remarks></remarks>
        Friend TopMostUniqueName As String

        ''' <summary>UniqueName of the classic MDI window restored as maximized window</summary>
        ''' <remarks></remarks>
        Friend MaximizedUniqueName As String

        ''' <summary>
        ''' Returns the handle of the topmost child window of the given window in Z-order, or 0 if
        ''' it has none.
        ''' </summary>
        Private Declare Function GetTopWindow Lib "user32" (ByVal hwnd As Integer) As Integer
#End Region

#Region "UserAppDataPath"
        ''' <summary>
        ''' Empty until the shared constructor has run. All file paths are built from it.
        ''' </summary>
        Private Shared m_UserDataPath As String = ""
#End Region

#Region "Filehandling Mutexes"
        ''' <summary>Mutex for file write accesses</summary>
        ''' <remarks></remarks>
        Private Shared m_FileWriteAccessMutex As System.Threading.Mutex = Nothing
        Private Shared ReadOnly Property FileWriteAccessMutex() As System.Threading.Mutex
            Get
                If m_FileWriteAccessMutex Is Nothing Then
                    Dim fNew As Boolean
                    ' A named mutex is shared by every process in the session that opens this
                    ' name, so several running instances serialise their writes to the settings
                    ' files. The created-new flag is not evaluated.
                    m_FileWriteAccessMutex = New System.Threading.Mutex(False, "{5EAACB40-4945-4afd-8709-558E8BEB30F2}", fNew)
                End If
                Return m_FileWriteAccessMutex
            End Get
        End Property
#End Region

#Region "private members"
        ''' <summary>profile name</summary>
        ''' <remarks></remarks>
        Private m_Name As String = ""

        ''' <summary>profile's format version</summary>
        ''' <remarks></remarks>
        Private m_FormatVersion As clsVersion


        ''' <summary>profile's XML string</summary>
        ''' <remarks></remarks>
        Private m_XMLString As String = ""


        ''' <summary>
        ''' A profile counts as empty until ReadProfileXML or CaptureProfile sets another type.
        ''' </summary>
        Private m_ProfileType As enumProfileType = enumProfileType.EmptyProfile

        ''' <summary>Read classicMDI-specific data from profile file</summary>
        ''' <remarks>during restore process</remarks>
        Private m_ClassicMDINode As XmlNode = Nothing

#End Region
        ''' <summary>
        ''' A new profile has no XML and no version, so IsValidProfile stays False until
        ''' ReadProfileXML, CaptureProfile or SetEmptyProfile runs.
        ''' </summary>
        Public Sub New()
            ' default constructor: new empty profile
        End Sub

        ''' <summary>GetUserDataPath from PWUIKernel</summary>
        ''' <remarks></remarks>
        Shared Sub New()
            ' Runs once per process, before the first use of clsProfile. All settings files live
            ' in this common folder.
            m_UserDataPath = PWPOUiKernel.SystemInformation.CommonAppSettingsPath
        End Sub

#Region "public properties"
        ''' <summary>profile name</summary>
        ''' <remarks></remarks>
        Public Property Name() As String
            Get
                Return m_Name
            End Get
            Set(ByVal Value As String)
                Try
                    Call PWDebug.TraceIn()

                    If m_Name <> Value Then
                        m_Name = Value

                        ' modify name in XML Data 
                        If m_XMLString <> "" Then
                            ' The XML is reparsed so that only the name attribute of the root
                            ' changes. A missing name attribute throws after m_Name has already
                            ' been updated.
                            Dim xmlDocument As New XmlDocument
                            Dim xnProfile As XmlElement
                            xnProfile = Nothing
                            xmlDocument.LoadXml(m_XMLString)
                            xnProfile = CType(xmlDocument.SelectSingleNode(CPROFILENODE), XmlElement)
                            If xnProfile IsNot Nothing Then
                                xnProfile.Attributes(CPROFILENAMEATTR).Value = m_Name
                                ' OuterXml of the root element keeps all child layout nodes
                                ' unchanged.
                                m_XMLString = xnProfile.OuterXml
                            End If
                        End If
                    End If

                    Call PWDebug.TraceOut()
                Catch ex As Exception
                    Call PWDebug.ShowException(ex)
                End Try
            End Set
        End Property

        ''' <summary>identifies a profile as valid or invalid</summary>
        ''' <remarks></remarks>
        Public ReadOnly Property IsValidProfile() As Boolean

            Get
                ' Validity depends only on the stored format version being supportable by the
                ' current profile version "1.4".
                If m_FormatVersion IsNot Nothing Then
                    Return m_FormatVersion.IsSupportable(CCURPROFILEVERSION)
                Else
                    Return False
                End If
            End Get

        End Property
        ''' <summary>identifies a profile as classicMDI or tabbedMDl profile</summary>
        Public ReadOnly Property ProfileType() As enumProfileType
            Get
                Return m_ProfileType
            End Get
        End Property
#End Region

#Region "public members"
        ''' <summary>Read profile xmlNode as part of the AppProfilesNode XML-Data</summary>
        ''' <param name="xNode">xml profile node</param>
        ''' <returns></returns>
        ''' <remarks>Calling sequence:
        ''' <para><see cref="QuaneVel.clsPlantModel.SetAppProfilesXML">QuaneVel.clsPlantModel.SetAppProfilesXML</see> -&gt; QuaneVel.clsProfiles.
        ''' <see cref="QuaneVel.clsProfiles.LoadWorkspaceData">LoadWorkspaceData</see></para>
        ''' </remarks>
        Public Function ReadProfileXML(ByVal xNode As XmlNode) As Boolean

            Try
                Call PWDebug.TraceIn()

                ' Goes through the Name setter, which may rewrite the old XML. The next lines
                ' discard that XML anyway.
                Name = ""
                m_FormatVersion = Nothing
                m_XMLString = ""

                ' read xml-node containing profile 
                Try
                    If xNode.Name <> CPROFILENODE Then
                        Return False
                    End If
                    ' Assigned to the field directly so the setter does not reparse XML that is
                    ' not loaded yet.
                    m_Name = xNode.Attributes(CPROFILENAMEATTR).Value
                    ' Any value other than TabbedMDI or EmptyProfile, including unknown ones, is
                    ' treated as ClassicMDI. A missing mdiType throws and makes the read fail.
                    Select Case xNode.Attributes(CMDITYPEATTR).Value
                        Case enumProfileType.TabbedMDI.ToString
                            m_ProfileType = enumProfileType.TabbedMDI
                        Case enumProfileType.EmptyProfile.ToString
                            m_ProfileType = enumProfileType.EmptyProfile
                        Case Else
                            m_ProfileType = enumProfileType.ClassicMDI
                    End Select
                    ' A missing or unparsable FormatVersion throws. The Catch below then leaves
                    ' m_FormatVersion Nothing, so IsValidProfile is False.
                    m_FormatVersion = New clsVersion(xNode.Attributes(CFORMATVERSIONATTR).Value)

                    ' get XML string from profile node
                    m_XMLString = xNode.OuterXml
                Catch ex As Exception
                    ' m_Name and m_ProfileType may already hold values from the rejected node.
                    ' Only the version is reset.
                    m_FormatVersion = Nothing
                    Return False
                End Try

                Return True

            Catch ex As Exception
                Call PWDebug.ShowException(ex)
                Return False
            End Try
        End Function

        ''' <summary>Write profile xmlNode as section of the AppProfilesNode XML-Data</summary>
        ''' <remarks>Calling sequence:
        ''' <para><see cref="QuaneVel.clsPlantModel.UpdateAppProfileData">QuaneVel.clsPlantModel.UpdateAppProfileData</see> -&gt; QuaneVel.clsProfiles.
        ''' <see cref="QuaneVel.clsProfiles.SaveWorkspaceData">SaveWorkspaceData</see></para>
        ''' </remarks>
        Public Sub WriteProfileXML(ByVal xmlWr As XmlTextWriter)
            Try

                Call PWDebug.TraceIn()

                ' write profile XML string
                xmlWr.WriteRaw(m_XMLString)

                Call PWDebug.TraceOut()

            Catch ex As Exception
                Call PWDebug.ShowException(ex)
            End Try
        End Sub

        ''' <summary>Gets a collection of <see cref="QuaneVel.clsProfileElement">profile elements</see></summary>
        ''' <remarks>Calling sequence:
        ''' <para>QuaneVel.clsProfiles.
        ''' <see cref="QuaneVel.clsProfiles.LoadWorkspaceData">LoadWorkspaceData</see> -&gt; 
        ''' QuaneVel.clsProfile.<see cref="QuaneVel.clsProfile.GetProfileConnectionData">GetProfileConnectionData</see> / 
        ''' QuaneVel.clsProfile.<see cref="QuaneVel.clsProfile.GetProfileWindowData">GetProfileWindowData</see></para>
        ''' </remarks>
        Public Function GetProfileConnectionData() As Collection
            Try

                Call PWDebug.TraceIn()

                Dim colOv As New Collection()
                Dim xDoc As New XmlDocument
                Dim xnList As XmlNodeList
                Dim xnChild As XmlNode

                ' Returns Nothing, not an empty collection, for invalid profiles and unparsable
                ' XML. Check for both cases.
                If Not Me.IsValidProfile Then
                    Return Nothing
                End If

                ' extract DTM elements of profile
                If m_XMLString.Length > 0 Then

                    ' put XML string into DOM parser
                    Try
                        ' load XML string into DOM parser
                        xDoc.Load(New StringReader(m_XMLString))
                    Catch ex As Exception
                        Return Nothing
                    End Try

                    ' extract node reffering to DTM elements of profile
                    xnList = xDoc.GetElementsByTagName(CPROJNODESNODE)
                    ' GetElementsByTagName searches the whole document. With zero or more than one
                    ' ProjNodes node the result is an empty collection.
                    If xnList.Count = 1 Then
                        xnChild = xnList.Item(0)

                        ' enumerate DTM elements
                        For Each xnChild In xnChild.ChildNodes
                            If xnChild.Name = CPROJNODENODE Then
                                ' create profile element
                                Try
                                    ' Entries whose clsProfileElement cannot be built are dropped
                                    ' silently. Items are added without keys, so duplicates are
                                    ' kept.
                                    colOv.Add(New clsProfileElement(CType(xnChild, XmlElement)), Nothing, Nothing, Nothing)
                                Catch ex As Exception
                                    ' do not process invalid profile elements
                                End Try
                            End If
                        Next
                    End If
                End If

                Return colOv

            Catch ex As Exception
                Call PWDebug.ShowException(ex)
                Return Nothing
            End Try
        End Function

        ''' <summary>Gets a collection of <see cref="QuaneVel.clsProfileElement">profile elements</see></summary>
        ''' <remarks>Calling sequence:
        ''' <para>QuaneVel.clsProfiles.
        ''' <see cref="QuaneVel.clsProfiles.LoadWorkspaceData">LoadWorkspaceData</see> -&gt; 
        ''' QuaneVel.clsProfile.<see cref="QuaneVel.clsProfile.GetProfileConnectionData">GetProfileConnectionData</see> / 
        ''' QuaneVel.clsProfile.<see cref="QuaneVel.clsProfile.GetProfileWindowData">GetProfileWindowData</see></para>
        ''' </remarks>
        Public Function GetProfileWindowData() As Collection
            Try

                Call PWDebug.TraceIn()

                Dim colOv As New Collection()
                Dim xDoc As New XmlDocument
                Dim xnList As XmlNodeList
                Dim XNchild As XmlNode

                If Not Me.IsValidProfile Then
                    Return Nothing
                End If

                ' extract window elements of profile
                If m_XMLString.Length > 0 Then

                    ' put XML string into DOM parser
                    Try
                        ' load XML string into DOM parser
                        xDoc.Load(New StringReader(m_XMLString))
                    Catch ex As Exception
                        Return Nothing
                    End Try

                    ' extract node reffering to window elements of profile
                    xnList = xDoc.GetElementsByTagName(CWINDOWSNODE)
                    If xnList.Count = 1 Then
                        XNchild = xnList.Item(0)

                        ' enumerate window elements
                        For Each xNode As XmlNode In XNchild.ChildNodes
                            ' create profile element
                            Dim PElement As New clsProfileElement(CType(xNode, XmlElement))
                            ' Entries that produce no ElementName are skipped instead of failing
                            ' the list.
                            If PElement.ElementName <> "" Then
                                colOv.Add(PElement, Nothing, Nothing, Nothing)
                            End If
                        Next
                    End If
                End If

                Return colOv

            Catch ex As Exception
                Call PWDebug.ShowException(ex)
                Return Nothing
            End Try
        End Function
#End Region

#Region "handle empty profile"
        Public Sub SetEmptyProfile()
            ' make sure, window collection clean for empty profile
            ' NOTE: should be done by function calling SetEmptyProfile already
            Dim AllWindows As ReadOnlyCollection(Of IQuaneVelWindow) = PWPO.WindowCollection

            Dim xmlStringWriter As New StringWriter
            Dim xmlWr As New XmlTextWriter(xmlStringWriter)

            ' An empty profile carries only name, type and version. The restore methods therefore
            ' find no layout nodes and return True without changing anything.
            xmlWr.WriteStartElement(CPROFILENODE)
            xmlWr.WriteAttributeString(CPROFILENAMEATTR, Me.Name)

            ' determine profile type -- irrelevant for empty profiles
            xmlWr.WriteAttributeString(CMDITYPEATTR, enumProfileType.EmptyProfile.ToString)

            ' save format version
            xmlWr.WriteAttributeString(CFORMATVERSIONATTR, CCURPROFILEVERSION)

            xmlWr.WriteEndElement()

            m_ProfileType = enumProfileType.EmptyProfile

            ' save format version
            m_FormatVersion = New clsVersion(CCURPROFILEVERSION)


            ' save profile data into XML string
            m_XMLString = xmlStringWriter.ToString

        End Sub
#End Region

        ''' <summary>Captures current MDI model state as Profile Data</summary>
        ''' <remarks>During Config Save, profile data section is updated calling this function
        ''' <para>Calling sequence:
        ''' <see cref="QuaneVel.clsProfiles.UpdateCurrentProfileData">UpdateCurrentProfileData()</see> -&gt;
        ''' QuaneVelProfile.<see cref="QuaneVel.clsProfile.CaptureProfile">CaptureProfile()</see></para>
        ''' </remarks>
        Public Sub CaptureProfile()
            Try

                Call PWDebug.TraceIn()
                Dim AllWindows As ReadOnlyCollection(Of IQuaneVelWindow) = PWPO.WindowCollection

                'Lese aktuelle Connection aus
                Dim xmlStringWriter As New StringWriter
                Dim xmlWr As New XmlTextWriter(xmlStringWriter)

                ' Node order: toolstrips, one MDI layout (tabbed or classic), docking, ProjNodes,
                ' PWWindows, Addins. Readers look nodes up by tag name and require each to appear
                ' exactly once.
                xmlWr.WriteStartElement(CPROFILENODE)
                xmlWr.WriteAttributeString(CPROFILENAMEATTR, Me.Name)

                ' determine profile type
                xmlWr.WriteAttributeString(CMDITYPEATTR, IIf(MainForm.TabbedMDI, enumProfileType.TabbedMDI.ToString, enumProfileType.ClassicMDI.ToString))

                ' save format version
                xmlWr.WriteAttributeString(CFORMATVERSIONATTR, CCURPROFILEVERSION)

                ' save toolstrip data
                xmlWr.WriteStartElement(CTOOLSTRIPSLAYOUTNODE)
                CaptureToolStripsData(xmlWr)
                xmlWr.WriteEndElement()

                ' save MDI child windows data
                If MainForm.TabbedMDI Then
                    xmlWr.WriteStartElement(CTABBEDLAYOUTNODE)
                    MainForm.TabbedMDIContainer.SaveConfigToXml(xmlWr)
                    xmlWr.WriteEndElement()
                Else
                    xmlWr.WriteStartElement(CCLASSICMDILAYOUTNODE)
                    CaptureClassicMDIData(xmlWr)
                    xmlWr.WriteEndElement()
                End If

                ' save window location
                xmlWr.WriteStartElement(CDOCKINGLAYOUTNODE)
                MainForm.DockManager.SaveConfigToXml(xmlWr)
                xmlWr.WriteEndElement()


                ' save references to Projekt-Treenodes
                xmlWr.WriteStartElement(CPROJNODESNODE)
                For Each Node As IQuaneVelProjectNode In SOLRIREL.Project.Collection
                    xmlWr.WriteStartElement(CPROJNODENODE)
                    xmlWr.WriteAttributeString(CSRCIDATTR, Node.Id)
                    ' Preview-online and go-online both count as connected ("1"). Every other
                    ' online state is written as "0".
                    If Node.OnlineState = QuaneVelEnumNodeOnlineState.ID_OSTATE_CONNECTEDONLINE Or _
                          Node.OnlineState = QuaneVelEnumNodeOnlineState.ID_OSTATE_CONNECTEDOFFLINE Then
                        xmlWr.WriteAttributeString(CDTMCONNECTEDATTR, "1")
                    Else
                        xmlWr.WriteAttributeString(CDTMCONNECTEDATTR, "0")
                    End If
                    xmlWr.WriteEndElement()
                Next
                xmlWr.WriteEndElement()

                ' save reference to window information
                xmlWr.WriteStartElement(CWINDOWSNODE)
                For Each PWin As IQuaneVelWindow In AllWindows

                    ' do not store modal dialogs
                    Dim bSaveWindow As Boolean = True
                    ' Modal forms are never recorded. Windows without a Source are skipped as
                    ' well.
                    Dim DForm As Form = TryCast(PWin, Form)
                    If DForm IsNot Nothing Then
                        If DForm.Modal Then
                            bSaveWindow = False
                        End If
                    End If
                    If bSaveWindow AndAlso PWin.Source IsNot Nothing Then
                        If TypeOf PWin.Source Is IQuaneVelProjectNode Then

                            ' save DTM window data
                            xmlWr.WriteStartElement(CDTMWINDOWNODE)

                            xmlWr.WriteAttributeString(CSRCIDATTR, PWin.Source.Id)

                            xmlWr.WriteAttributeString(CWINUITYPATTR, CStr(PWin.UiTyp))

                            Dim TypInfo As String = ""
                            If PWin.UiTypInfo IsNot Nothing Then
                                TypInfo = PWin.UiTypInfo.ToString
                            End If
                            xmlWr.WriteAttributeString(CWINTYPINFOATTR, TypInfo)

                            xmlWr.WriteEndElement()

                        ElseIf TypeOf PWin.Source Is IQuaneVelAddinKernel Then

                            ' save addin window data
                            xmlWr.WriteStartElement(CADDINWINDOWNODE)

                            xmlWr.WriteAttributeString(CSRCIDATTR, PWin.Source.Id)

                            xmlWr.WriteAttributeString(CWINUITYPATTR, CStr(PWin.UiTyp))

                            Dim TypInfo As String = ""
                            If PWin.UiTypInfo IsNot Nothing Then
                                TypInfo = PWin.UiTypInfo.ToString
                            End If
                            xmlWr.WriteAttributeString(CWINTYPINFOATTR, TypInfo)

                            xmlWr.WriteEndElement()

                        ElseIf PWin.UiTypInfo = "{6CFE2534-1F78-4b30-AC8F-0A89CAAD974E}" Or _
                               PWin.UiTypInfo = "{4D7C5625-6687-4dc5-A7F8-B6D5EBDF045C}" Then
                            ' save project oriented window data
                            xmlWr.WriteStartElement(CPWPOWINDOWNODE)

                            xmlWr.WriteAttributeString(CSRCIDATTR, PWin.Source.Id)

                            xmlWr.WriteAttributeString(CWINUITYPATTR, CStr(PWin.UiTyp))

                            Dim TypInfo As String = ""
                            If PWin.UiTypInfo IsNot Nothing Then
                                TypInfo = PWin.UiTypInfo.ToString
                            End If
                            xmlWr.WriteAttributeString(CWINTYPINFOATTR, TypInfo)

                            xmlWr.WriteEndElement()
                        End If
                    End If
                Next
                xmlWr.WriteEndElement()

                CaptureAddinProfileInformation(xmlWr)

                xmlWr.WriteEndElement()

                ' save profile data into XML string
                m_ProfileType = CType(IIf(MainForm.TabbedMDI, enumProfileType.TabbedMDI, enumProfileType.ClassicMDI), enumProfileType)

                ' save format version
                m_FormatVersion = New clsVersion(CCURPROFILEVERSION)
                m_XMLString = xmlStringWriter.ToString
                Call PWDebug.TraceOut()

            Catch ex As Exception
                Call PWDebug.ShowException(ex)
            End Try
        End Sub


#Region "TabbedWindowDataHandling"
        ''' <summary>Gets XML tabbed layout data as document</summary>
        ''' <remarks></remarks>
        Private Shared Function GetTabbedLayout(verbose As Boolean, Optional ByRef filename As String = "") As XmlDocument
            Dim xdoc As XmlDocument = Nothing
            ' filename is set even when the file does not exist, so the caller always gets the
            ' path.
            filename = Path.Combine(m_UserDataPath, TABBEDCFGFILE)
            If File.Exists(filename) Then
                Try
                    xdoc = New XmlDocument
                    xdoc.Load(filename)
                Catch ex As Exception
                    ' Message output is optional so that the parameterless IsValidTabbedLayout can
                    ' check the file quietly.
                    If verbose = True Then
                        ShowMessage(MSG_CANT_LOAD_MDI_LAYOUT, JALREFEN.Enumerations.QuaneVelEnumMessageTypes.ID_MSG_INFORMATION, 0, "")
                    End If
                    xdoc = Nothing
                End Try
            End If
            Return xdoc
        End Function

        ''' <summary>Loads tabbed MDI windows layout</summary>
        ''' <returns>Boolean informing caller, if restore end successfull or not</returns>
        ''' <remarks>Calling sequence:
        ''' <para>QuaneVel.clsProfiles.DoRestoreProfileWindows() -&gt; QuaneVel.clsProfile.RestoreProfileTabbedWindows()</para>
        ''' this is a shared Method to be used before a single profile object is instanciated</remarks>
        Public Shared Function LoadTabbedLayout() As Boolean
            Dim LayoutOK As Boolean = False
            Try

                Call PWDebug.TraceIn()

                Dim filenam As String = ""
                Dim xdoc As XmlDocument = GetTabbedLayout(True, filenam)
                If xdoc IsNot Nothing Then
                    'valid MDI Layout file ? 
                    LayoutOK = IsValidTabbedLayout(xdoc)
                    'feed it into the TabbedMDI Container
                    If LayoutOK Then
                        Try
                            ' The container configuration is loaded before the windows are
                            ' created. OnLoadTabPage stores each page's uniqueName in TabPage.Tag
                            ' during this load, so tab pages exist before AttachToTabPage runs
                            ' below.
                            MainForm.TabbedMDIContainer.LoadConfigFromFile(filenam)
                        Catch ex As Exception
                            ShowMessage(MSG_CANT_LOAD_MDI_LAYOUT, JALREFEN.Enumerations.QuaneVelEnumMessageTypes.ID_MSG_INFORMATION, 0, "")
                            LayoutOK = False
                        End Try
                    End If
                    'Position Tabs for all windows *even those not visible in tabbedcontainer
                    If LayoutOK Then
                        Dim xNl As XmlNodeList = xdoc.GetElementsByTagName(CWINDOWNODE)
                        Dim TabLoaded As New List(Of String)
                        For Each WinNode As XmlElement In xNl
                            Dim PrElement As New clsProfileElement(WinNode)
                            Dim id As String = ""
                            If PrElement.ElementName <> "" Then
                                ' The loop stops at the first window that cannot be opened.
                                ' Windows opened before it stay open, and the method returns
                                ' False.
                                LayoutOK = LoadProfileWindow(PrElement, id)
                                If Not LayoutOK Then
                                    Exit For
                                End If
                                Dim MDIChild As frmPWStdForm = TryCast(PWPO.GetWindow(id), frmPWStdForm)
                                If MDIChild IsNot Nothing Then
                                    MDIChild.AttachToTabPage()
                                    TabLoaded.Add(id)
                                End If
                            Else
                                LayoutOK = False
                                Exit For
                            End If
                        Next
                    End If

                End If
                Call PWDebug.TraceOut()
            Catch ex As Exception
                Call PWDebug.ShowException(ex)
            End Try
            Return LayoutOK
        End Function

        ''' <summary>Save Current MDI layout to XML file with name = <i>Profile FileName</i></summary>
        ''' <remarks>Autosave during config save in case of no profile or default profile
        ''' and consecutive when loading another profile.
        ''' Calling sequence:
        ''' <para>QuaneVel.clsProfiles.
        ''' <see cref="QuaneVel.clsProfiles.SaveWorkspaceData">SaveWorkspaceData()</see> -&gt; 
        ''' QuaneVel.clsProfile.
        ''' <see cref="QuaneVel.clsProfile.SaveTabbedLayout">SaveTabbedLayout()</see> or
        ''' QuaneVel.clsProfiles.
        ''' <see cref="QuaneVel.clsProfiles.LoadSelectedProfile">LoadSelectedProfile()</see>-&gt;
        ''' QuaneVel.clsProfile.
        ''' <see cref="QuaneVel.clsProfile.SaveTabbedLayout">SaveTabbedLayout()</see></para>
        ''' </remarks>
        Public Shared Sub SaveTabbedLayout()

            Try

                Call PWDebug.TraceIn()

                ' WaitOne blocks without a timeout. The Finally below releases the mutex even when
                ' the write throws, and the release must happen on this same thread.
                FileWriteAccessMutex.WaitOne()
                Try
                    Try
                        Dim filenam As String = Path.Combine(m_UserDataPath, TABBEDCFGFILE)
                        MainForm.TabbedMDIContainer.SaveConfigToFile(filenam)
                        ' Runs while the mutex is held, so no other instance rewrites the file
                        ' between saving it and this call.
                        clsFile.AllowAllAccess(filenam)
                    Catch ex As Exception
                        ' Rethrown so that the Finally releases the mutex first and the outer
                        ' Catch then shows the error.
                        Throw ex
                    End Try

                Finally
                    FileWriteAccessMutex.ReleaseMutex()
                End Try

                Call PWDebug.TraceOut()

            Catch ex As Exception
                Call PWDebug.ShowException(ex)
            End Try
        End Sub

        ''' <summary>Builds XML string related to tabbed layout.</summary>
        ''' <returns>String containing XML data related to tabbed layout.</returns>
        ''' <remarks>Calling sequence:
        ''' <para>QuaneVel.clsProfile.CaptureProfile() -&gt; QuaneVel.clsProfile.CaptureTabbedLayout()</para></remarks>
        Public Shared Function CaptureTabbedLayout() As String
            Dim layoutXML As String = ""
            Try

                Call PWDebug.TraceIn()

                ' create XML string buffer for layout data
                Dim xmlStringWriter As New StringWriter
                Dim xmlWr As New XmlTextWriter(xmlStringWriter)

                ' write layout node
                xmlWr.WriteStartElement(CTABBEDLAYOUTNODE)

                ' write DotNetMagic layout node (alse saving TabPages !)
                MainForm.TabbedMDIContainer.SaveConfigToXml(xmlWr)

                xmlWr.WriteEndElement()


                ' get XML string from buffer
                layoutXML = xmlStringWriter.ToString
                Call PWDebug.TraceOut()

            Catch ex As Exception
                Call PWDebug.ShowException(ex)
            End Try

            Return layoutXML
        End Function

        ''' <summary>Detetes the configuration file of tabbed windows layout</summary>
        ''' <remarks></remarks>
        Public Shared Sub DeleteTabbedLayout()
            Try

                Call PWDebug.TraceIn()

                ' delete configuration file in Local Settings folder
                If clsFile.FileExist(m_UserDataPath + TABBEDCFGFILE) Then
                    ' Plain concatenation gives the same path as Path.Combine only when
                    ' m_UserDataPath ends with a separator.
                    clsFile.ExtKill(m_UserDataPath + TABBEDCFGFILE)
                End If

                Call PWDebug.TraceOut()

            Catch ex As Exception
                Call PWDebug.ShowException(ex)
            End Try
        End Sub

        ''' <summary>Restore all MDI Windows of current profile (XMLstring):</summary>
        ''' <returns>Boolean status</returns>
        ''' <remarks>Calling sequence:
        ''' <para>QuaneVel.clsProfiles.DoLoadSelectedProfile()-&gt;clsProfile.RestoreProfileTabbedWindows()</para></remarks>
        Public Function RestoreProfileTabbedWindows() As Boolean

            Try
                Call PWDebug.TraceIn()

                Dim xDoc As New XmlDocument
                Dim xnList As XmlNodeList
                Dim XNchild As XmlNode

                If Not Me.IsValidProfile Then
                    Return False
                End If

                ' extract tabbed elements of profile
                If m_XMLString.Length > 0 Then

                    ' put XML string into DOM parser
                    Try
                        ' load XML string into DOM parser
                        xDoc.Load(New StringReader(m_XMLString))
                    Catch ex As Exception
                        Return False
                    End Try

                    ' extract node reffering to tabbed layout elements of profile
                    xnList = xDoc.GetElementsByTagName(CTABBEDLAYOUTNODE)
                    If xnList.Count = 1 Then
                        XNchild = xnList.Item(0)

                        'Restore Layout only if DotNetmagicData are containeed in the profile
                        xnList = xDoc.GetElementsByTagName(CTABBEDDATANODE)
                        ' The tabbed layout is applied only with exactly one tabbed layout node
                        ' and exactly one PWTabbedData node of supported version. Otherwise the
                        ' method still returns True, meaning no error rather than layout applied.
                        If xnList.Count = 1 AndAlso IsValidTabbedNode(xnList.Item(0)) Then
                            ' The reader gets only the inner XML of the layout node. MoveToContent
                            ' skips to its first element, which is what the container expects.
                            Dim XrdCh As New XmlTextReader(New StringReader(XNchild.InnerXml))
                            XrdCh.MoveToContent()
                            MainForm.TabbedMDIContainer.LoadConfigFromXml(XrdCh)
                        End If

                    End If
                End If
                Return True

            Catch ex As Exception
                Call PWDebug.ShowException(ex)
                Return False
            End Try

        End Function

        ''' <summary>Restores tabbed layout data from a set of xml data</summary>
        ''' <param name="layoutXML">Xml representation of tabbed layout data.</param>
        ''' <remarks>Not called yet.</remarks>
        Public Shared Sub RestoreTabbedLayout(layoutXML As String)
            Try

                Call PWDebug.TraceIn()
                ' put XML string into DOM parser
                Dim Doc As New XmlDocument
                ' A parse failure is swallowed and leaves an empty document, so nothing is loaded.
                ' There is no version check here, unlike RestoreProfileTabbedWindows.
                If layoutXML.Length > 0 Then
                    Try
                        ' load XML string into DOM parser
                        Doc.Load(New StringReader(layoutXML))
                    Catch ex As Exception
                    End Try

                    ' extract node reffering to tabbed layout elements of profile
                    Dim Nl As XmlNodeList = Doc.GetElementsByTagName(CTABBEDLAYOUTNODE)
                    If Nl.Count = 1 Then
                        Dim XrCh As New XmlTextReader(New StringReader(Nl.Item(0).InnerXml))
                        XrCh.MoveToContent()
                        MainForm.TabbedMDIContainer.LoadConfigFromXml(XrCh)
                    End If
                End If

                Call PWDebug.TraceOut()

            Catch ex As Exception
                Call PWDebug.ShowException(ex)
            End Try
        End Sub

        ''' <summary>Check access on data related to TabbedLayout.</summary>
        ''' <param name="xNode">Xml node containing data related to tabbed layout</param>
        ''' <remarks></remarks>
        Private Shared Function IsValidTabbedNode(ByVal xNode As XmlNode) As Boolean
            Try
                Call PWDebug.TraceIn()

                Try
                    ' A missing attribute or an unparsable version throws inside. The inner Catch
                    ' turns both into False.
                    Dim xAt As XmlAttribute = xNode.Attributes(CFORMATVERSIONATTR)
                    Dim CDataVer As New clsVersion(xAt.Value)
                    Return CDataVer.IsSupportable(CCURTABBEDDATAVERSION)
                Catch ex As Exception
                End Try
                Return False

            Catch ex As Exception
                Call PWDebug.ShowException(ex)
                Return False
            End Try
        End Function

        ' writes custom tabbed layout data
        ''' <summary>Writes XML string related to tabbed windows layout (called during tabbedLayout save in Mainform of case of a tabbedMDI.)</summary>
        ''' <param name="xmlWr">XmlStringWriter</param>
        ''' <remarks>Calling sequence:
        ''' <para>QuaneVelDotNetMagic.frmMain.SaveContainerStructure_Tabbed() -&gt; 
        ''' QuaneVel.clsProfile.OnSaveTabbedCustomData(xmlWr as XmlTextWriter) -&gt; QuaneVel.clsProfile.OnSaveTabPage</para></remarks>
        Public Shared Sub OnSaveTabbedCustomData(ByVal xmlWr As XmlTextWriter)

            Try
                Call PWDebug.TraceIn()

                Dim AllWindows As ReadOnlyCollection(Of IQuaneVelWindow) = PWPO.WindowCollection
                xmlWr.WriteStartElement(CTABBEDDATANODE)
                xmlWr.WriteAttributeString(CFORMATVERSIONATTR, CCURTABBEDDATAVERSION)

                'also wrtie window data related to user dockable windows 
                For Each win As IQuaneVelWindow In AllWindows
                    Dim Child As frmPWStdForm = TryCast(win, frmPWStdForm)
                    ' Only non-modal, non-docking standard forms with an addin source are written.
                    ' TypeOf on a Nothing source is False, so windows without a source are
                    ' skipped.
                    If Child IsNot Nothing AndAlso Not CType(Child, System.Windows.Forms.Form).Modal AndAlso Not Child.IsDocking Then
                        If TypeOf win.Source Is IQuaneVelAddinKernel Then
                            xmlWr.WriteStartElement(CWINDOWNODE)
                            xmlWr.WriteAttributeString(CUNIQUENAMEATTR, Child.UniqueName)
                            xmlWr.WriteAttributeString(CSRCIDATTR, win.Source.Id)
                            xmlWr.WriteAttributeString(CWINUITYPATTR, CStr(win.UiTyp))
                            xmlWr.WriteAttributeString(CWINTYPINFOATTR, win.UiTypInfo)
                            xmlWr.WriteEndElement()
                        End If
                    End If
                Next

                xmlWr.WriteEndElement()

                Call PWDebug.TraceOut()

            Catch ex As Exception
                Call PWDebug.ShowException(ex)
            End Try

        End Sub

        ''' <summary>Writes XML string related to tabbed windows layout (called during tabbedLayout save in Mainform of case of a tabbedMDI.)</summary>
        ''' <remarks>Calling sequence:
        ''' <para>QuaneVelDotNetMagic.frmMain.SaveContainerStructure_Tabbed() -&gt; 
        ''' QuaneVel.clsProfile.OnSaveTabbedCustomData(xmlWr as XmlTextWriter)</para></remarks>
        Friend Shared Sub OnSaveTabPage(ByVal xmlWr As XmlTextWriter, ByVal tbPage As Crownwood.DotNetMagic.Controls.TabPage)

            Try
                Call PWDebug.TraceIn()

                xmlWr.WriteStartElement(CTABBEDMDIWINDOWNODE)
                ' The uniqueName written here is what OnLoadTabPage later puts into TabPage.Tag.
                xmlWr.WriteAttributeString(CUNIQUENAMEATTR, CType(MainForm.GetControlForTabPage(tbPage), frmPWStdForm).UniqueName)
                xmlWr.WriteEndElement()

                Call PWDebug.TraceOut()

            Catch ex As Exception
                Call PWDebug.ShowException(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Reads the custom tab page data written by OnSaveTabPage and keeps the uniqueName on the
        ''' page for attaching windows later.
        ''' </summary>
        Friend Shared Sub OnLoadTabPage(ByVal xmlRd As XmlTextReader, ByVal tbPage As Crownwood.DotNetMagic.Controls.TabPage)
            Try
                Call PWDebug.TraceIn()

                ' Moves to the node directly after the tab page element. Tag is left unchanged
                ' unless that node is a TabbedMDIWindow element.
                xmlRd.Read()

                If xmlRd.Name = CTABBEDMDIWINDOWNODE Then
                    tbPage.Tag = xmlRd.GetAttribute(CUNIQUENAMEATTR)
                End If

                Call PWDebug.TraceOut()

            Catch ex As Exception
                Call PWDebug.ShowException(ex)
            End Try
        End Sub
        ''' <summary>
        ''' Opens the window described by a profile element unless a matching one is open. Returns
        ''' True for reused windows, skipped missing addins and newly opened windows; id is set only
        ''' for new ones.
        ''' </summary>
        Friend Shared Function LoadProfileWindow(prof As clsProfileElement, Optional ByRef id As String = "") As Boolean
            Dim asr As IAsyncResult
            Dim rc As Boolean = False
            Dim colW As ReadOnlyCollection(Of IQuaneVelWindow) = PWPO.WindowCollection

            id = ""
            'look for already existing window  
            For Each win As IQuaneVelWindow In colW
                If win.Source IsNot Nothing Then
                    ' Note: source deleted protection
                    If prof.SourceId = win.Source.Id And prof.UITyp = win.UiTyp And prof.TypInfo = win.UiTypInfo Then
                        rc = True
                        Exit For
                    End If
                End If
            Next
            If rc = False Then
                Dim src As IQuaneVelDescriptor = Nothing
                ' These two type-info values must stay identical to the ones in CaptureProfile.
                ' There they decide which windows are written as PWPOWindow, and here they select
                ' MainForm as the source.
                If prof.TypInfo = "{6CFE2534-1F78-4b30-AC8F-0A89CAAD974E}" Or prof.TypInfo = "{4D7C5625-6687-4dc5-A7F8-B6D5EBDF045C}" Then
                    'this is an PWPOwindow:
                    src = MainForm
                Else
                    'get the source of a PWWindow
                    src = PWPOUiKernel.GetAddin(prof.SourceId)
                    ' A missing addin returns True, so windows of addins that are not loaded are
                    ' skipped without aborting the layout restore.
                    If src Is Nothing Then
                        rc = True
                    End If
                End If
                If src IsNot Nothing Then

                    'Create a new Window waiting for return value
                    Dim newid As String = clsGuid.GetGuid(False)
                    asr = PWPOUiKernel.BeginShowWindow(newid, src, prof.UITyp, prof.TypInfo, Nothing, Nothing)
                    ' When BeginShowWindow returns Nothing, rc stays False and the caller stops
                    ' loading further windows.
                    If asr IsNot Nothing Then
                        id = PWPOUiKernel.EndShowWindow(asr)
                        rc = id <> ""
                    End If
                End If
            End If
            Return rc
        End Function
#End Region

#Region "DockingLayoutDataHandling"
        ''' <summary>Restore docking windows from DockingConfigFile
        ''' </summary>
        ''' <returns>Boolean informing caller, if restore end successfull or not</returns>
        ''' <remarks>Called by MainForm before profile data are restored, if available
        ''' <para>SOLRIREL.frmMain.Restore_Forms_Positions() -&gt; QuaneVel.clsProfile.LoadDockingLayout()</para></remarks>
        Public Shared Function LoadDockingLayout() As Boolean
            ' Returns False when the file is missing or unreadable, or when any stored window
            ' cannot be reopened.
            Dim rc As Boolean = False
            Dim xdoc As XmlDocument
            Dim xNl As XmlNodeList
            Try
                Call PWDebug.TraceIn()
                Dim filenam As String = Path.Combine(m_UserDataPath, DOCKINGCFGFILE)
                If clsFile.FileExist(filenam) Then
                    xdoc = New XmlDocument
                    Try
                        xdoc.Load(filenam)
                        rc = True
                    Catch ex As Exception
                        ShowMessage(MSG_CANT_LOAD_DOCKING_LAYOUT, JALREFEN.Enumerations.QuaneVelEnumMessageTypes.ID_MSG_INFORMATION, 0, "")
                    End Try
                    'valid docking Layout file ? 
                    If rc Then
                        xNl = xdoc.GetElementsByTagName(CDOCKDATANODE)
                        ' The version is checked only when exactly one PWDockingData node exists.
                        ' A file without that node passes with rc still True.
                        If xNl.Count = 1 Then rc = IsValidDockingNode(xNl.Item(0))
                    End If
                    If rc Then
                        xNl = xdoc.GetElementsByTagName(CDOCKABLEWINDOWNODE)
                        ' All dockable windows are created before the dock manager reads the file.
                        ' A single entry without ElementName, or a window that fails to open,
                        ' skips the dock layout entirely.
                        For Each winEl As XmlElement In xNl
                            Dim prElm As New clsProfileElement(winEl)
                            If prElm.ElementName = "" Then
                                rc = False
                                Exit For
                            End If
                            Dim id As String = ""
                            rc = LoadProfileWindow(prElm, id)
                            If Not rc Then
                                Exit For
                            End If
                        Next
                    End If
                    If rc Then
                        Try
                            'feed it into Tabbed Docking Layout
                            MainForm.DockManager.LoadConfigFromFile(filenam)
                        Catch ex As Exception
                            ' A failure while applying the dock layout only shows a message. rc
                            ' stays True.
                            ShowMessage(MSG_CANT_LOAD_DOCKING_LAYOUT, JALREFEN.Enumerations.QuaneVelEnumMessageTypes.ID_MSG_INFORMATION, 0, "")
                        End Try
                    End If

                End If

                Call PWDebug.TraceOut()

            Catch ex As Exception
                Call PWDebug.ShowException(ex)
                rc = False
            End Try
            Return rc
        End Function

        ''' <summary>Save Docking Layout to current config folder.</summary>
        ''' <remarks>Autosave during config save .<br/>
        ''' <para>Calling sequence: 
        ''' <see cref="QuaneVel.clsProfile.SaveDockingLayout">SaveDockingLayout()</see> -&gt; 
        ''' QuaneVel.clsProfile.<see cref="QuaneVel.clsProfile.SaveDockingLayout">SaveDockingLayout()</see></para></remarks>
        Public Shared Sub SaveDockingLayout()

            Try

                Call PWDebug.TraceIn()

                FileWriteAccessMutex.WaitOne()
                Try
                    Try
                        Dim filenam As String = Path.Combine(m_UserDataPath, DOCKINGCFGFILE)
                        MainForm.DockManager.SaveConfigToFile(filenam)
                        clsFile.AllowAllAccess(filenam)
                    Catch ex As Exception
                        Throw ex
                    End Try

                Finally
                    FileWriteAccessMutex.ReleaseMutex()
                End Try

                Call PWDebug.TraceOut()

            Catch ex As Exception
                Call PWDebug.ShowException(ex)
            End Try

        End Sub

        ''' <summary>Restore all docking windows of current profile:
        ''' Docking is restored *before* MDI windows</summary>
        ''' <returns>Boolean status</returns>
        ''' <remarks>
        ''' <para>Calling sequence:
        ''' QuaneVel.clsProfiles.DoLoadSelectedProfile()-&gt;clsProfile.RestoreProfileDockingWindows()</para></remarks>
        Public Function RestoreProfileDockingWindows() As Boolean

            Try
                Call PWDebug.TraceIn()

                Dim xDoc As New XmlDocument
                Dim xnList As XmlNodeList
                Dim XNchild As XmlNode

                If Not Me.IsValidProfile Then
                    Return False
                End If

                ' extract docking elements of profile
                If m_XMLString.Length > 0 Then

                    ' put XML string into DOM parser
                    Try
                        ' load XML string into DOM parser
                        xDoc.Load(New StringReader(m_XMLString))
                    Catch ex As Exception
                        Return False
                    End Try

                    ' extract node reffering to docking layout elements of profile
                    xnList = xDoc.GetElementsByTagName(CDOCKINGLAYOUTNODE)
                    If xnList.Count = 1 Then
                        XNchild = xnList.Item(0)
                        'Restore Layout only if DotNetmagicData are containeed in the profile
                        xnList = xDoc.GetElementsByTagName(CDOCKDATANODE)
                        ' Same rule as for the tabbed layout: the layout is applied only with
                        ' exactly one supported PWDockingData node, and True is returned either
                        ' way.
                        If xnList.Count = 1 AndAlso IsValidDockingNode(xnList.Item(0)) Then
                            Dim XrdCh As New XmlTextReader(New StringReader(XNchild.InnerXml))
                            XrdCh.MoveToContent()
                            MainForm.DockManager.LoadConfigFromXml(XrdCh)
                        End If

                    End If
                End If
                Return True

            Catch ex As Exception
                Call PWDebug.ShowException(ex)
                Return False
            End Try
        End Function
        Private Shared Function IsValidDockingNode(ByVal xNode As XmlNode) As Boolean
            Try
                Call PWDebug.TraceIn()

                Try
                    Dim xAt As XmlAttribute = xNode.Attributes(CFORMATVERSIONATTR)
                    Dim CDataVer As New clsVersion(xAt.Value)
                    Return CDataVer.IsSupportable(CCURDOCKDATAVERSION)
                Catch ex As Exception
                End Try
                Return False

            Catch ex As Exception
                Call PWDebug.ShowException(ex)
                Return False
            End Try
        End Function

        ''' <summary>Check if a valid Layout XML is available either from file or from profile
        ''' </summary>
        ''' <returns>Boolean status</returns>
        ''' <remarks>Not used at present time</remarks>
        Public Shared Function IsValidTabbedLayout() As Boolean
            Try
                Call PWDebug.TraceIn()
                Dim rc As Boolean = False
                ' Checks quietly. No message is shown for an unreadable file.
                Dim xdoc As XmlDocument = GetTabbedLayout(False)
                If xdoc IsNot Nothing Then
                    rc = IsValidTabbedLayout(xdoc)
                End If
                Call PWDebug.TraceOut()
                Return rc
            Catch ex As Exception
                Call PWDebug.ShowException(ex)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' False when the file has no PWTabbedData node, several of them, or an unsupported
        ''' version.
        ''' </summary>
        Private Shared Function IsValidTabbedLayout(xdoc As XmlDocument) As Boolean

            'valid MDI Layout file ? 
            Dim rc As Boolean = False
            Dim xNl As XmlNodeList

            'check version of tabbed layout

            xNl = xdoc.GetElementsByTagName(CTABBEDDATANODE)
            If xNl IsNot Nothing AndAlso xNl.Count = 1 Then
                ' The tabbed data node is checked with IsValidDockingNode, so its version is
                ' compared with CCURDOCKDATAVERSION, not CCURTABBEDDATAVERSION. Both are "1.1"
                ' now. Changing only one of them changes which tabbed layout files pass this
                ' check.
                rc = IsValidDockingNode(xNl.Item(0))
            End If

            Return rc
        End Function

        ''' <summary>Write custom DockingLayoutData to XML StringWriter: 
        ''' write all windows (other than MDI) which are in docking area.</summary>
        ''' <remarks>Calling Sequence:
        ''' <para>QuaneVelDotNetMagic.frmMain.SaveContainerStructure_Custom() -&gt; 
        ''' QuaneVel.clsProfile.OnSaveCustomData()</para></remarks>
        Public Shared Sub OnSaveDockingCustomData(ByVal xmlWr As XmlTextWriter)

            Try
                Call PWDebug.TraceIn()

                xmlWr.WriteStartElement(CDOCKDATANODE)
                xmlWr.WriteAttributeString(CFORMATVERSIONATTR, CCURDOCKDATAVERSION)
                'write window data related to user dockable windows 
                xmlWr.WriteStartElement(CDOCKABLEWINDOWSNODE)
                ' Contents whose control is not an IQuaneVelWindow are not written. Each entry
                ' stores the content's UniqueName, which OnLoadDockingCustomData reads back.
                For Each c As Content In MainForm.DockManager.Contents
                    Dim win As IQuaneVelWindow = TryCast(c.Control, IQuaneVelWindow)
                    If win IsNot Nothing AndAlso win.Source IsNot Nothing Then
                        xmlWr.WriteStartElement(CDOCKABLEWINDOWNODE)
                        xmlWr.WriteAttributeString(CUNIQUENAMEATTR, c.UniqueName)
                        xmlWr.WriteAttributeString(CSRCIDATTR, win.Source.Id)
                        xmlWr.WriteAttributeString(CWINUITYPATTR, CStr(win.UiTyp))
                        xmlWr.WriteAttributeString(CWINTYPINFOATTR, win.UiTypInfo)
                        xmlWr.WriteEndElement()

                    End If
                Next
                ' Closes DockableWindows, then PWDockingData.
                xmlWr.WriteEndElement()
                xmlWr.WriteEndElement()

                Call PWDebug.TraceOut()
            Catch ex As Exception
                Call PWDebug.ShowException(ex)
            End Try
        End Sub

        ''' <summary>Read custom data portion from config.xml containing info RE: docking area (MDI and CRD windows)</summary>
        ''' <remarks>Calling Sequence:
        ''' <para>Docking.Configuration.LoadFromXmlReader() -&gt; 
        ''' QuaneVel.clsProfile.OnLoadCustomData() -&gt; 
        ''' QuaneVelDotNetMagic.frmMain.AddContent() -&gt; 
        ''' QuaneVelDotNetMagic.frmMain.frmMain_ShowContent()</para></remarks>
        Public Shared Sub OnLoadDockingCustomData(ByVal xmlRd As XmlTextReader)
            Try
                Call PWDebug.TraceIn()

                If xmlRd.Name = CDOCKDATANODE Then
                    If Not xmlRd.IsEmptyElement Then
                        xmlRd.ReadStartElement(CDOCKDATANODE)
                        If xmlRd.Name = CDOCKABLEWINDOWSNODE Then
                            If Not xmlRd.IsEmptyElement Then
                                xmlRd.ReadStartElement(CDOCKABLEWINDOWSNODE)
                                While xmlRd.NodeType = XmlNodeType.Element
                                    If xmlRd.Name = CDOCKABLEWINDOWNODE Then
                                        ' GetAttribute returns Nothing when the attribute is
                                        ' missing, and VB compares a Nothing string as equal to
                                        ' "". So a missing uniqueName and an empty uniqueName are
                                        ' both skipped here.
                                        If xmlRd.GetAttribute(CUNIQUENAMEATTR) <> Nothing Then
                                            ' Registers an empty content under the saved unique
                                            ' name so the dock manager can place it. No control is
                                            ' attached at this point.
                                            MainForm.AddContent(CType(Nothing, Control), New ControlInfo(False), xmlRd.GetAttribute(CUNIQUENAMEATTR), "", Nothing)
                                        End If
                                    End If
                                    ' Each DockableWindow is written as an empty element, so one
                                    ' Read reaches the next sibling. The loop ends at the first
                                    ' non-element node, normally the closing DockableWindows tag.
                                    xmlRd.Read()
                                End While
                                xmlRd.ReadEndElement()
                            Else
                                xmlRd.Read()
                            End If
                        End If
                    Else
                        xmlRd.Read()
                    End If
                End If

                Call PWDebug.TraceOut()

            Catch ex As Exception
                Call PWDebug.ShowException(ex)
            End Try
        End Sub

#End Region

#Region "ClassicMDILayoutDataHandling"
        ''' <summary>Load classical MDI windows layout file data into internal XmlNode
        ''' 
        ''' </summary>
        ''' <returns>Boolean informing caller, if restore end successfull or not</returns>
        ''' <remarks>Calling sequence:
        ''' <para>QuaneVel.clsProfiles.DoLoadSelectedWorkspace() -&gt;QuaneVel.clsProfile.
        ''' <see cref="QuaneVel.clsProfile.LoadClassicMDILayout">LoadClassicMDILayout()</see></para></remarks>
        Public Function LoadClassicMDILayout() As Boolean
            Dim rc As Boolean = False
            Dim xdoc As XmlDocument
            Dim xNl As XmlNodeList
            Try
                Call PWDebug.TraceIn()
                Dim filenam As String = Path.Combine(m_UserDataPath, CLASSICMDICFGFILE)
                If clsFile.FileExist(filenam) Then
                    xdoc = New XmlDocument
                    Try
                        xdoc.Load(filenam)
                        rc = True
                    Catch ex As Exception
                        ShowMessage(MSG_CANT_LOAD_MDI_LAYOUT, JALREFEN.Enumerations.QuaneVelEnumMessageTypes.ID_MSG_INFORMATION, 0, "")
                    End Try
                    'valid MDI Layout file ? 
                    If rc Then
                        xNl = xdoc.GetElementsByTagName(CCLASSICMDICONFIGNODE)
                        ' With zero or several ClassicMDIConfig nodes, rc stays True,
                        ' m_ClassicMDINode is left as it was, and the windows below are still
                        ' opened.
                        If xNl.Count = 1 Then
                            rc = IsValidClassicMDINode(xNl.Item(0))
                            If rc Then
                                ' Kept for GetMDIChildData, which reads sizes, states and Z-order
                                ' from this node after the windows are opened.
                                m_ClassicMDINode = xNl.Item(0)
                            End If
                        End If
                    End If
                    If rc Then
                        Dim id As String = ""
                        xNl = xdoc.GetElementsByTagName(CCLASSICMDIWINDOWNODE)
                        ' LoadProfileWindow resets id to "" on each call, so a value from the
                        ' previous entry is not reused.
                        For Each winEl As XmlElement In xNl
                            Dim prElm As New clsProfileElement(winEl)
                            If prElm.ElementName = "" Then
                                rc = False
                                Exit For
                            End If
                            rc = LoadProfileWindow(prElm, id)
                            If Not rc Then
                                Exit For
                            End If
                            Dim MDIChild As frmPWStdForm = TryCast(PWPO.GetWindow(id), frmPWStdForm)
                            If MDIChild IsNot Nothing Then
                                ' Windows that already existed give an empty id. For them the
                                ' lookup is not expected to return a window, and they are not
                                ' attached again.
                                MDIChild.AttachToMDIChild()
                            End If
                        Next
                    End If

                End If
                Call PWDebug.TraceOut()

            Catch ex As Exception
                Call PWDebug.ShowException(ex)
            End Try
            Return rc
        End Function

        ''' <summary>Check if a valid ClassicMDI-XML is available in current config folder</summary>
        ''' <remarks></remarks>
        Public Shared Function IsLoadableClassicMDILayout() As Boolean
            Try
                Call PWDebug.TraceIn()
                ' Same concatenation rule as for the delete. Path.Combine is used where the files
                ' are written.
                If clsFile.FileExist(m_UserDataPath + CLASSICMDICFGFILE) AndAlso IsValidClassicMDIConfigFile(m_UserDataPath + CLASSICMDICFGFILE) Then
                    Return True
                End If
                Return False

            Catch ex As Exception
                Call PWDebug.ShowException(ex)
                Return False
            End Try

        End Function

        ''' <summary>Save classicMDI Layout to current config folder.</summary>
        ''' <remarks>Autosave during config save .<br/>
        ''' <para>Calling sequence: QuaneVel.clsProfiles.
        ''' <see cref="QuaneVel.clsProfiles.UpdateCurrentProfileData">UpdateCurrentProfileData()</see> -&gt;
        ''' QuaneVel.clsProfiles.DoSaveCurrentProfile()-&gt;QuaneVelProfile.clsProfile.
        ''' <see cref="QuaneVel.clsProfile.CaptureProfile">CaptureProfile()</see>) -&gt; 
        ''' QuaneVel.clsProfile.<see cref="QuaneVel.clsProfile.SaveClassicMDILayout">SaveClassicMDILayout()</see></para></remarks>
        Public Shared Sub SaveClassicMDILayout()

            Try

                Call PWDebug.TraceIn()

                FileWriteAccessMutex.WaitOne()
                Try
                    Try
                        Dim filenam As String = Path.Combine(m_UserDataPath, CLASSICMDICFGFILE)

                        ' With Nothing as encoding the file is written as UTF-8, and an existing
                        ' file is overwritten.
                        Using xmlWr As New XmlTextWriter(filenam, Nothing)
                            xmlWr.Formatting = Formatting.Indented

                            ' start xml
                            xmlWr.WriteStartDocument()
                            ' CaptureClassicMDIData handles its own exceptions, so errors there
                            ' never reach this Catch. WriteEndDocument closes any element still
                            ' open.
                            CaptureClassicMDIData(xmlWr)

                            ' end xml
                            xmlWr.WriteEndDocument()
                            xmlWr.Flush()
                            ' Close here is followed by Dispose at End Using. Calling it twice is
                            ' harmless.
                            xmlWr.Close()
                        End Using
                        clsFile.AllowAllAccess(filenam)
                    Catch ex As Exception
                        Throw ex
                    End Try

                Finally
                    FileWriteAccessMutex.ReleaseMutex()
                End Try

                Call PWDebug.TraceOut()

            Catch ex As Exception
                Call PWDebug.ShowException(ex)
            End Try
        End Sub

        ''' <summary>Builds XML string related to classic MDI layout.</summary>
        ''' <returns>String containing XML data related to classic MDI layout.
        ''' </returns>
        ''' <remarks>Calling sequence:
        ''' <para><see cref="QuaneVel.clsProfile.CaptureProfile">QuaneVel.clsProfile.CaptureProfile()</see> -&gt; 
        ''' QuaneVel.clsProfile.<see cref="QuaneVel.clsProfile.CaptureClassicMDIData">CaptureClassicMDIData()(Shared)</see></para>
        ''' <para><see cref="QuaneVel.clsProfile.SaveClassicMDILayout">QuaneVel.clsProfile.SaveClassicMDILayout(Shared)</see> -&gt; 
        ''' QuaneVel.clsProfile.<see cref="QuaneVel.clsProfile.CaptureClassicMDIData">CaptureClassicMDIData()(Shared)</see></para></remarks>
        Public Shared Function CaptureClassicMDILayout() As String

            Dim layoutXML As String = ""

            Try

                Call PWDebug.TraceIn()

                ' create XML string buffer for layout data
                Dim xmlStringWriter As New StringWriter
                Dim xmlWr As New XmlTextWriter(xmlStringWriter)

                ' write layout node
                xmlWr.WriteStartElement(CCLASSICMDILAYOUTNODE)
                CaptureClassicMDIData(xmlWr)
                xmlWr.WriteEndElement()

                ' get XML string from buffer
                layoutXML = xmlStringWriter.ToString

                Call PWDebug.TraceOut()

            Catch ex As Exception
                Call PWDebug.ShowException(ex)
            End Try

            Return layoutXML
        End Function

        ''' <summary>Detetes the configuration file of classic MDI layout</summary>
        ''' <remarks></remarks>
        Public Shared Sub DeleteClassicMDILayout()
            Try

                Call PWDebug.TraceIn()

                ' delete configuration file in Current Config folder
                If clsFile.FileExist(m_UserDataPath + CLASSICMDICFGFILE) Then
                    clsFile.ExtKill(m_UserDataPath + CLASSICMDICFGFILE)
                End If

                Call PWDebug.TraceOut()

            Catch ex As Exception
                Call PWDebug.ShowException(ex)
            End Try
        End Sub

        ''' <returns>Boolean informing caller, if restore end successfull or not</returns>
        ''' <remarks>Calling sequence:
        ''' <para><see cref="QuaneVel.clsProfiles.DoLoadSelectedProfile">QuaneVel.clsProfiles.DoLoadSelectedProfile()</see> -&gt;QuaneVel.clsProfile.
        ''' <see cref="QuaneVel.clsProfile.PreRestoreProfileClassicMDIWindows">PreRestoreProfileClassicMDIWindows()</see> -&gt;</para></remarks>
        Public Function PreRestoreProfileClassicMDIWindows() As Boolean

            ' Only picks up the classic MDI node. Windows are opened elsewhere, and sizes are read
            ' later through GetMDIChildData.
            Try
                Call PWDebug.TraceIn()

                Dim xDoc As New XmlDocument
                Dim xnList As XmlNodeList
                Dim xNode As XmlNode

                If Not Me.IsValidProfile Then
                    Return False
                End If

                ' extract classic MDI elements of profile
                If m_XMLString.Length > 0 Then
                    ' put XML string into DOM parser
                    Try
                        ' load XML string into DOM parser
                        xDoc.Load(New StringReader(m_XMLString))
                    Catch ex As Exception
                        Return False
                    End Try

                    ' extract node reffering to classic MDI layout elements of profile
                    xnList = xDoc.GetElementsByTagName(CCLASSICMDILAYOUTNODE)
                    If xnList.Count = 1 Then
                        xNode = xnList.Item(0)
                        xnList = xDoc.GetElementsByTagName(CCLASSICMDICONFIGNODE)
                        If xnList.Count = 1 Then
                            ' read classicMDI ConfigNode Data
                            xNode = xnList.Item(0)
                            ' m_ClassicMDINode is only ever assigned, never cleared. Without a
                            ' valid node in this profile it keeps any earlier value, and the
                            ' method still returns True.
                            If IsValidClassicMDINode(xNode) Then
                                ' finally read classicMDI window layout data
                                Me.m_ClassicMDINode = xNode
                            End If
                        End If
                    End If
                End If

                Return True

            Catch ex As Exception
                Call PWDebug.ShowException(ex)
                Return False
            End Try
        End Function

        ''' <summary>Restores ClassicMDI-specific data from a set of xml data</summary>
        ''' <param name="layoutXML">Xml representation of classic MDI layout.</param>
        ''' <remarks>Calling sequence:
        ''' <para><see cref="QuaneVel.clsProfiles.DoLoadSelectedProfile">QuaneVel.clsProfiles.DoLoadSelectedProfile()
        ''' </see> -&gt;QuaneVel.clsProfile.
        ''' <see cref="QuaneVel.clsProfile.PreRestoreClassicMDILayout">PreRestoreClassicMDILayout()</see></para></remarks>
        Public Sub PreRestoreClassicMDILayout(ByVal layoutXML As String)

            Try

                Call PWDebug.TraceIn()

                ' put XML string into DOM parser
                Dim xDoc As New XmlDocument
                Dim xnList As XmlNodeList
                Dim xn As XmlNode

                If layoutXML.Length > 0 Then

                    ' load XML string into DOM parser
                    Try
                        ' load XML string into DOM parser
                        xDoc.Load(New StringReader(layoutXML))
                    Catch ex As Exception
                    End Try

                    ' extract node reffering to classic MDI layout elements of profile
                    xnList = xDoc.GetElementsByTagName(CCLASSICMDILAYOUTNODE)
                    If xnList.Count = 1 Then
                        xn = xnList.Item(0)

                        xnList = xDoc.GetElementsByTagName(CCLASSICMDICONFIGNODE)
                        If xnList.Count = 1 Then
                            xn = xnList.Item(0)
                            ' No version check is skipped here, but a parse failure is swallowed.
                            ' An unparsable string leaves an empty document, so nothing is
                            ' assigned.
                            If IsValidClassicMDINode(xn) Then
                                Me.m_ClassicMDINode = xn
                            End If
                        End If

                    End If
                End If

                Call PWDebug.TraceOut()

            Catch ex As Exception
                Call PWDebug.ShowException(ex)
            End Try
        End Sub

        ''' <summary>Writes XML string related to classic MDI layout.</summary>
        ''' <param name="xmlWr">XmlTextWriter to write the data into.</param>
        ''' <remarks>Calling sequence:<para>
        ''' <see cref="QuaneVel.clsProfile.SaveClassicMDILayout">QuaneVel.clsProfile.SaveClassicMDILayout()</see> -&gt; 
        ''' QuaneVel.clsProfile.CaptureClassicMDIData()</para>
        ''' <para><see cref="QuaneVel.clsProfile.CaptureClassicMDILayout">QuaneVel.clsProfile.CaptureClassicMDILayout()</see> -&gt; 
        ''' QuaneVel.clsProfile.CaptureClassicMDIData()</para>
        ''' </remarks>
        Private Shared Sub CaptureClassicMDIData(ByVal xmlWr As XmlTextWriter)

            Dim PWMDIChild As frmPWStdForm
            Dim TP As Integer
            Dim AllWindows As ReadOnlyCollection(Of IQuaneVelWindow)
            Dim TopWin As IntPtr

            Try
                Call PWDebug.TraceIn()

                AllWindows = PWPO.WindowCollection

                ' start classic MDI data node
                xmlWr.WriteStartElement(CCLASSICMDICONFIGNODE)
                xmlWr.WriteAttributeString(CFORMATVERSIONATTR, CCURCLASSICDATAVERSION)

                ' determine the top MDI child window of the classic MDI container
                TopWin = MainForm.ClassicMDIContainer.Handle
                ' GetTopWindow returns the topmost child of the MDI client in Z-order. Each MDI
                ' child handle below is compared with it, so at most one window gets the isTopMost
                ' attribute.
                TP = GetTopWindow(TopWin.ToInt32())

                For Each Win As IQuaneVelWindow In AllWindows
                    If TypeOf Win Is frmPWStdForm Then
                        PWMDIChild = CType(Win, frmPWStdForm)
                        ' Only standard forms that have an MDI child and an addin source are
                        ' saved. And evaluates both conditions.
                        If PWMDIChild.MDIChild IsNot Nothing And TypeOf Win.Source Is IQuaneVelAddinKernel Then
                            ' start classic MDI window's node
                            xmlWr.WriteStartElement(CCLASSICMDIWINDOWNODE)

                            ' write size and location of normal windows, otherwise the default size
                            If PWMDIChild.MDIChild.WindowState = FormWindowState.Normal Then
                                ' Stored only for Normal windows, as client size "WxH" and outer
                                ' position "Left+Top", for example "640x480" and "10+20".
                                ' GetMDIChildData splits on the same "x" and "+" characters, so
                                ' both sides must keep these separators.
                                xmlWr.WriteAttributeString(CSIZEATTR, CStr(PWMDIChild.MDIChild.ClientSize.Width) + "x" + CStr(PWMDIChild.MDIChild.ClientSize.Height))
                                xmlWr.WriteAttributeString(CLOCATIONATTR, CStr(PWMDIChild.MDIChild.Left) + "+" + CStr(PWMDIChild.MDIChild.Top))
                            ElseIf Not PWMDIChild.DefaultMDISize.IsEmpty Then
                                xmlWr.WriteAttributeString(CSIZEATTR, CStr(PWMDIChild.DefaultMDISize.Width) + "x" + CStr(PWMDIChild.DefaultMDISize.Height))
                            End If
                            xmlWr.WriteAttributeString(CSTATEATTR, CStr(PWMDIChild.MDIChild.WindowState))

                            'Write Z-Order topmost state
                            TopWin = PWMDIChild.MDIChild.Handle
                            ' The attribute is written only for the top window. A missing
                            ' isTopMost is read back as False.
                            If TopWin.ToInt32 = TP Then xmlWr.WriteAttributeString(CTOPMOSTATTR, "1")

                            xmlWr.WriteAttributeString(CUNIQUENAMEATTR, PWMDIChild.UniqueName)
                            xmlWr.WriteAttributeString(CSRCIDATTR, Win.Source.Id)
                            xmlWr.WriteAttributeString(CWINUITYPATTR, CStr(Win.UiTyp))
                            xmlWr.WriteAttributeString(CWINTYPINFOATTR, Win.UiTypInfo)

                            ' end window node
                            xmlWr.WriteEndElement()

                        End If
                    End If
                Next

                ' end classic MDI data node
                xmlWr.WriteEndElement()

                Call PWDebug.TraceOut()

            Catch ex As Exception
                Call PWDebug.ShowException(ex)
            End Try
        End Sub

        ''' <summary>Finds MDI window related to the DefaultNode and returns the node, 
        ''' if found, otherwise Nothing.</summary>
        ''' <param name="UniqueName">The UniqueName of the window, for which the datanode should be copied from the DefaultNode of ClassicMDILayout</param>
        ''' <returns>True or False, depending on the success of the function</returns>
        ''' <remarks>Call sequence:
        ''' <para><see cref="QuaneVel.clsProfiles.DoLoadSelectedProfile">QuaneVel.clsProfiles.DoLoadSelectedProfile()
        ''' </see> -&gt;QuaneVel.clsProfile.OnMDIWindowsRestored-&gt;<see cref="QuaneVel.clsProfile.GetDefaultMDIChildData">GetDefaultMDIChildData</see></para>
        ''' <para>Restore MDI/DTM windows in Application Profile is executed in contrast to other 
        ''' restore actions after the (last) Open Confirm of DTM windows with wait cursor visible. 
        ''' The window size and state of MDI/DTM windows is set by frmMain.MDIChildActivate. 
        ''' If a window of minimized state restored in profile is activated by frmMain.MDIChildActivate, the
        ''' frmMain.ActiveMDIChangeDefaultSettings function is called restoring the default window size 
        ''' for the MDI window regardless of profile settings. This is to avoid the problem of maximized sub-view
        ''' of DTM window. To get seleced profile settings the datanode related to the window is called directly.</para></remarks>
        Public Function GetMDIChildData(UniqueName As String, ByRef fSize As Size, ByRef Location As Point, ByRef WindowState As FormWindowState, ByRef bTopMost As Boolean) As Boolean

            Try
                Call PWDebug.TraceIn()
                If m_ClassicMDINode Is Nothing Then
                    Return False
                End If

                ' The first window node whose uniqueName matches wins. The ByRef outputs are
                ' assigned one after another, so a node that throws part way (for example "640x"
                ' as Size) may leave fSize already changed while the search goes on.
                For Each Node As XmlNode In m_ClassicMDINode.ChildNodes
                    If Node.Name = CCLASSICMDIWINDOWNODE Then
                        Try
                            If Node.Attributes(CUNIQUENAMEATTR).Value = UniqueName Then
                                Dim szAry() As String
                                If Node.Attributes(CSIZEATTR) IsNot Nothing Then
                                    ' Example: "640x480" becomes width 640 and height 480. A
                                    ' missing Size leaves the caller's fSize unchanged.
                                    szAry = Node.Attributes(CSIZEATTR).Value.Split("x"c)
                                    fSize = New Size
                                    fSize.Width = CInt(szAry(0))
                                    fSize.Height = CInt(szAry(1))
                                End If
                                If Node.Attributes(CLOCATIONATTR) IsNot Nothing Then
                                    ' Example: "10+20" becomes X 10 and Y 20. A missing Location
                                    ' leaves the caller's value unchanged.
                                    szAry = Node.Attributes(CLOCATIONATTR).Value.Split("+"c)
                                    Location = New Point
                                    Location.X = CInt(szAry(0))
                                    Location.Y = CInt(szAry(1))
                                End If
                                ' State is written as the numeric value of FormWindowState,
                                ' because CStr on an enum gives its number: "0" Normal, "1"
                                ' Minimized, "2" Maximized. A missing or non-numeric State throws,
                                ' and the inner Catch skips this node.
                                WindowState = CType(CInt(Node.Attributes(CSTATEATTR).Value), FormWindowState)
                                If WindowState = FormWindowState.Maximized Then
                                    ' MaximizedUniqueName and TopMostUniqueName are only set here,
                                    ' never cleared. They keep the last matching window across
                                    ' calls and across profiles.
                                    MaximizedUniqueName = UniqueName
                                End If
                                bTopMost = False
                                If Node.Attributes(CTOPMOSTATTR) IsNot Nothing Then
                                    bTopMost = (Node.Attributes(CTOPMOSTATTR).Value = "1")
                                End If
                                If bTopMost Then
                                    TopMostUniqueName = UniqueName
                                End If
                                Return True
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                Next

                ' False means no window node with this uniqueName could be read.
                Return False

            Catch ex As Exception
                ' After the error is shown the function ends with the default False.
                Call PWDebug.ShowException(ex)
            End Try
        End Function

        ''' <summary>Check access on data related to ClassicMDILayout. Used also with general layout data.</summary>
        ''' <param name="xNode">Xml node containing data related to classic MDI layout</param>
        ''' <returns>Test of version support</returns>
        ''' <remarks></remarks>
        Private Shared Function IsValidClassicMDINode(ByVal xNode As XmlNode) As Boolean

            Try
                Call PWDebug.TraceIn()

                Try
                    Dim xAt As XmlAttribute = xNode.Attributes(CFORMATVERSIONATTR)
                    Dim CDataVer As New clsVersion(xAt.Value)
                    Return CDataVer.IsSupportable(CCURCLASSICDATAVERSION)
                Catch ex As Exception
                End Try
                Return False

            Catch ex As Exception
                Call PWDebug.ShowException(ex)
                Return False
            End Try
        End Function

        ''' <summary>Check access on data related to ClassicMDILayout from file. Can be used before complete profile setup (only filename available).</summary>
        ''' <param name="filename">Fixed name of ClassicMDI layout file</param>
        ''' <returns>Test of version support</returns>
        ''' <remarks></remarks>
        Private Shared Function IsValidClassicMDIConfigFile(ByVal filename As String) As Boolean
            Try
                Call PWDebug.TraceIn()
                Dim xDoc As New XmlDocument
                Dim xnList As XmlNodeList

                ' load XML string into DOM parser
                Try
                    ' The file is parsed once only for the check. The loader parses it again.
                    xDoc.Load(filename)
                Catch ex As Exception
                    Return False
                End Try

                xnList = xDoc.GetElementsByTagName(CCLASSICMDICONFIGNODE)
                If xnList.Count = 1 Then
                    Return IsValidClassicMDINode(xnList.Item(0))
                Else
                    Return False
                End If

            Catch ex As Exception
                Call PWDebug.ShowException(ex)
                Return False
            End Try
        End Function

#End Region

#Region "ToolstripLayoutDataHandling"
        ''' <summary>Check if a Toolstrips Layout XML is available in current config folder</summary>
        ''' <remarks></remarks>
        Public Shared Function IsLoadableToolStripsLayout() As Boolean
            Try
                Call PWDebug.TraceIn()

                ' Same concatenation rule as for the classic MDI file.
                If clsFile.FileExist(m_UserDataPath + TOOLSTRIPSFILE) AndAlso IsValidToolStripsConfigFile(m_UserDataPath + TOOLSTRIPSFILE) Then
                    Return True
                End If
                Return False

            Catch ex As Exception
                Call PWDebug.ShowException(ex)
                Return False
            End Try
        End Function

        ''' <summary>reads toolstrip data from structured XML file (with default appData)</summary>
        ''' <remarks>Calling sequence:
        ''' <para>QuaneVel.clsProfiles.DoLoadSelectedProfile() -&gt; QuaneVel.clsProfile.LoadToolStripsLayout()</para></remarks>
        Public Shared Function LoadToolStripsLayout() As Boolean
            Dim layoutLoaded As Boolean

            Try

                Call PWDebug.TraceIn()

                Dim xDoc As New XmlDocument
                Dim xnList As XmlNodeList
                Dim xnNode As XmlNode

                If clsFile.FileExist(m_UserDataPath + TOOLSTRIPSFILE) Then
                    ' IsValidToolStripsConfigFile already required exactly one supported
                    ' ToolStripsConfig node. The True fallbacks below are reached only if the file
                    ' changes between its two reads.
                    If IsValidToolStripsConfigFile(m_UserDataPath + TOOLSTRIPSFILE) Then
                        ' utilize MS XML DOM parser to read XML file 
                        Try
                            ' load XML file into DOM parser
                            xDoc.Load(m_UserDataPath + TOOLSTRIPSFILE)
                        Catch ex As Exception
                            Return False
                        End Try

                        ' extract Toolstrip configuration data of XML file
                        xnList = xDoc.GetElementsByTagName(CTOOLSTRIPSCONFIGNODE)
                        If xnList.Count = 1 Then

                            ' read Toolstrip configuration node and validate whether all nodes in the path exist
                            xnNode = xnList.Item(0)
                            If IsValidToolStripsNode(xnNode) Then

                                ' finally read Toolstrip layout data node and validate whether all nodes in the path exist
                                layoutLoaded = LoadToolStripData(xnNode)
                            Else
                                layoutLoaded = True
                            End If
                        Else
                            layoutLoaded = True
                        End If
                    Else
                        ShowMessage(MSG_CANT_LOAD_TOOL_STRIPS_LAYOUT, JALREFEN.Enumerations.QuaneVelEnumMessageTypes.ID_MSG_INFORMATION, 0, "")
                        layoutLoaded = False
                    End If
                Else
                    ' A missing file returns False without a message. An unsupported file shows a
                    ' message and also returns False.
                    layoutLoaded = False
                End If

                Return layoutLoaded

            Catch ex As Exception
                Call PWDebug.ShowException(ex)
                Return False
            End Try

        End Function

        ''' <summary>Captures data related toolstrip layout and saves it to structured XML file (with default appData)</summary>
        ''' <remarks>Calling sequence:
        ''' <para>QuaneVel.clsProfiles.DoSaveCurrentProfile() -&gt; QuaneVel.clsProfile.CaptureProfile() -&gt; 
        ''' QuaneVel.clsProfile.SaveToolStripsLayout()</para></remarks>
        Public Shared Sub SaveToolStripsLayout()

            Try

                Call PWDebug.TraceIn()

                FileWriteAccessMutex.WaitOne()
                Try
                    Try
                        Dim filenam As String = Path.Combine(m_UserDataPath, TOOLSTRIPSFILE)
                        Using xmlWr As New XmlTextWriter(filenam, Nothing)
                            xmlWr.Formatting = Formatting.Indented

                            ' start xml
                            xmlWr.WriteStartDocument()

                            CaptureToolStripsData(xmlWr)

                            ' end xml
                            xmlWr.WriteEndDocument()
                            xmlWr.Flush()
                            xmlWr.Close()
                        End Using
                        clsFile.AllowAllAccess(filenam)
                    Catch ex As Exception
                        Throw ex
                    End Try
                Finally
                    FileWriteAccessMutex.ReleaseMutex()
                End Try

                Call PWDebug.TraceOut()

            Catch ex As Exception
                Call PWDebug.ShowException(ex)
            End Try

        End Sub

        ''' <summary>reads and loads toolstrips data from current cfg folder</summary>
        ''' <remarks>Calling sequence:
        ''' <para>QuaneVel.clsProfiles.DoLoadSelectedProfile() -&gt; QuaneVel.clsProfile.RestoreProfileToolStrips()</para></remarks>
        Public Function RestoreProfileToolStrips() As Boolean

            Try
                Call PWDebug.TraceIn()
                Dim xDoc As New XmlDocument
                Dim xnList As XmlNodeList
                Dim xnNode As XmlNode

                If Not Me.IsValidProfile Then
                    Return False
                End If

                ' extract toolstrip elements of profile
                If m_XMLString.Length > 0 Then

                    ' put XML string into DOM parser
                    Try
                        ' load XML string into DOM parser
                        xDoc.Load(New StringReader(m_XMLString))
                    Catch ex As Exception
                        Return False
                    End Try

                    ' extract node reffering to toolstrip layout elements of profile
                    xnList = xDoc.GetElementsByTagName(CTOOLSTRIPSLAYOUTNODE)
                    If xnList.Count = 1 Then
                        xnNode = xnList.Item(0)

                        ' extract Toolstrip configuration data of XML string
                        xnList = xDoc.GetElementsByTagName(CTOOLSTRIPSCONFIGNODE)
                        If xnList.Count = 1 Then

                            ' read Toolstrip configuration node and validate whether all nodes in the path exist
                            xnNode = xnList.Item(0)
                            If IsValidToolStripsNode(xnNode) Then

                                ' finally read Toolstrip layout data node and validate whether all nodes in the path exist
                                Return LoadToolStripData(xnNode)
                            End If
                        End If
                    End If
                End If

                Return True

            Catch ex As Exception
                Call PWDebug.ShowException(ex)
                Return False
            End Try

        End Function

        ''' <summary>writes XML string related to toolstrip layout.</summary>
        ''' <param name="xmlWr">xml data formatter</param>
        ''' <remarks>Calling Syntax: <para>
        ''' <see cref="QuaneVel.clsProfile.CaptureProfile">QuaneVel.clsProfile.CaptureProfile()</see> -&gt; 
        ''' QuaneVel.clsProfile.<see cref="QuaneVel.clsProfile.CaptureToolStripsData">CaptureToolStripsData()</see></para>
        ''' <para><see cref="QuaneVel.clsProfile.SaveToolStripsLayout">QuaneVel.clsProfile.SaveToolStripsLayout()</see>-&gt; 
        ''' QuaneVel.clsProfile.<see cref="QuaneVel.clsProfile.CaptureToolStripsData">CaptureToolStripsData()</see></para>
        ''' </remarks>
        Private Shared Sub CaptureToolStripsData(ByVal xmlWr As XmlTextWriter)

            Dim lstToolStrips As List(Of clsProfileToolStrip)
            Dim enAlign As TabAlignment

            Try

                Call PWDebug.TraceIn()

                ' start toolstrip data node
                xmlWr.WriteStartElement(CTOOLSTRIPSCONFIGNODE)
                xmlWr.WriteAttributeString(CFORMATVERSIONATTR, CCURSTRIPDATAVERSION)

                ' get toolstrips information of main window
                lstToolStrips = MainForm.GetToolStripsLayout()

                ' write toolstrips information as required 
                enAlign = TabAlignment.Top
                ' Always writes four panels, even empty ones. enAlign += 1 relies on Top through
                ' Right being consecutive values, with Top lowest and Right highest.
                Do
                    xmlWr.WriteStartElement(CTOOLSTRIPSPANELNODE)

                    If enAlign = TabAlignment.Top Then
                        xmlWr.WriteAttributeString(CALIGNMENTATTR, CALIGNTOPVAL)
                    ElseIf enAlign = TabAlignment.Bottom Then
                        xmlWr.WriteAttributeString(CALIGNMENTATTR, CALIGNBOTTOMVAL)
                    ElseIf enAlign = TabAlignment.Left Then
                        xmlWr.WriteAttributeString(CALIGNMENTATTR, CALIGNLEFTVAL)
                    ElseIf enAlign = TabAlignment.Right Then
                        xmlWr.WriteAttributeString(CALIGNMENTATTR, CALIGNRIGHTVAL)
                    End If

                    ' The whole list is scanned once per alignment, so each strip lands in the
                    ' panel matching its Alignment.
                    With lstToolStrips.GetEnumerator
                        Dim profToolStrip As clsProfileToolStrip
                        While .MoveNext
                            profToolStrip = .Current

                            If profToolStrip.Alignment = enAlign Then

                                xmlWr.WriteStartElement(CTOOLSTRIPNODE)

                                xmlWr.WriteAttributeString(CROWATTR, profToolStrip.Row.ToString)
                                xmlWr.WriteAttributeString(CPOSITIONATTR, profToolStrip.Position.ToString)
                                xmlWr.WriteAttributeString(CVISIBLEATTR, IIf(profToolStrip.Visibility, "1", "0"))
                                xmlWr.WriteAttributeString(CUNIQUENAMEATTR, profToolStrip.UniqueName)

                                xmlWr.WriteEndElement()
                            End If
                        End While
                        .Dispose()
                    End With

                    xmlWr.WriteEndElement()

                    enAlign += 1
                Loop While enAlign <= TabAlignment.Right

                ' end toolstrip data node
                xmlWr.WriteEndElement()

                Call PWDebug.TraceOut()

            Catch ex As Exception
                Call PWDebug.ShowException(ex)
            End Try
        End Sub

        ''' <summary>reads toolstrips data from a set of xml data</summary>
        ''' <param name="xNode">Xml node containing general toolstrips layout data</param>
        ''' <returns>Boolean informing caller, if restore ends successfull or not</returns>
        ''' <remarks>Calling Syntax: <para>
        ''' <see cref="QuaneVel.clsProfile.RestoreProfileToolStrips">QuaneVel.clsProfile.RestoreProfileToolStrips()</see>
        ''' -&gt; QuaneVel.clsProfile.<see cref="QuaneVel.clsProfile.LoadToolStripData">LoadToolStripData()</see></para>
        ''' <para><see cref="QuaneVel.clsProfile.LoadToolStripsLayout">QuaneVel.clsProfile.LoadToolStripsLayout()</see> -&gt; 
        ''' QuaneVel.clsProfile.<see cref="QuaneVel.clsProfile.LoadToolStripData">LoadToolStripData()</see></para>
        ''' </remarks>
        Private Shared Function LoadToolStripData(ByVal xNode As XmlNode) As Boolean

            Try

                Call PWDebug.TraceIn()

                Dim Profileliste As List(Of clsProfileToolStrip) = New List(Of clsProfileToolStrip)
                Dim ToolStripAlignment As TabAlignment

                ' read each ToolStrip panels and its containing ToolStrips of config data
                For Each xnChild As XmlNode In xNode.ChildNodes
                    Dim CurProfile As clsProfileToolStrip
                    If xnChild.Name = CTOOLSTRIPSPANELNODE Then

                        ' read and interpret alignment attribute of panel
                        If xnChild.Attributes(CALIGNMENTATTR) Is Nothing Then
                            Return False
                        End If
                        ' An unrecognised Alignment value leaves ToolStripAlignment unchanged:
                        ' Top, the default, for the first panel, otherwise the previous panel's
                        ' alignment.
                        Select Case xnChild.Attributes(CALIGNMENTATTR).Value
                            Case CALIGNTOPVAL
                                ToolStripAlignment = TabAlignment.Top
                            Case CALIGNBOTTOMVAL
                                ToolStripAlignment = TabAlignment.Bottom
                            Case CALIGNLEFTVAL
                                ToolStripAlignment = TabAlignment.Left
                            Case CALIGNRIGHTVAL
                                ToolStripAlignment = TabAlignment.Right
                        End Select

                        ' read every ToolStrip of panel for detailed data
                        For Each xnToolStrip As XmlNode In xnChild.ChildNodes
                            If xnToolStrip.Name = CTOOLSTRIPNODE Then
                                CurProfile = New clsProfileToolStrip
                                'New Version Toolstrip
                                CurProfile.Alignment = ToolStripAlignment
                                If xnToolStrip.Attributes(CROWATTR) Is Nothing Then
                                    Return False
                                End If
                                ' A non-numeric Row or Position throws. The outer handler shows
                                ' it, and the function ends with the default False.
                                CurProfile.Row = CInt(xnToolStrip.Attributes(CROWATTR).Value)
                                If xnToolStrip.Attributes(CPOSITIONATTR) Is Nothing Then
                                    Return False
                                End If
                                CurProfile.Position = CInt(xnToolStrip.Attributes(CPOSITIONATTR).Value)
                                If xnToolStrip.Attributes(CVISIBLEATTR) Is Nothing Then
                                    Return False
                                End If
                                CurProfile.Visibility = (xnToolStrip.Attributes(CVISIBLEATTR).Value = "1")
                                If xnToolStrip.Attributes(CUNIQUENAMEATTR) Is Nothing Then
                                    Return False
                                End If
                                CurProfile.UniqueName = xnToolStrip.Attributes(CUNIQUENAMEATTR).Value
                                ' Entries stored under these three fixed identifiers are renamed
                                ' to the QuaneVelEnumMenuTyp member names, so they match strips
                                ' named after the enum.
                                Select Case CurProfile.UniqueName
                                    Case "{D68A3662-A219-4166-856C-E582C163819E}22"
                                        CurProfile.UniqueName = (JALREFEN.Enumerations.QuaneVelEnumMenuTyp.ID_TOOLBAR_PROJECT).ToString
                                    Case "{D68A3662-A219-4166-856C-E582C163819E}23"
                                        CurProfile.UniqueName = (JALREFEN.Enumerations.QuaneVelEnumMenuTyp.ID_TOOLBAR_VIEW).ToString
                                    Case "{D68A3662-A219-4166-856C-E582C163819E}20"
                                        CurProfile.UniqueName = (JALREFEN.Enumerations.QuaneVelEnumMenuTyp.ID_TOOLBAR_SPECIFIC).ToString
                                End Select
                                Profileliste.Add(CurProfile)
                            End If
                        Next xnToolStrip

                    End If
                Next xnChild

                ' All strips are applied in one call, and only after the whole node was read.
                MainForm.SetToolStripsLayout(Profileliste)

                Call PWDebug.TraceOut()

                Return True

            Catch ex As Exception
                Call PWDebug.ShowException(ex)
            End Try
        End Function

        ''' <summary>Check access on data related to ToolStripsLayout.</summary>
        ''' <param name="xNode">Xml node containing data related to toolstrips layout</param>
        ''' <returns>Test of version support</returns>
        ''' <remarks></remarks>
        Private Shared Function IsValidToolStripsNode(ByVal xNode As XmlNode) As Boolean

            Try

                Call PWDebug.TraceIn()

                Try
                    Dim xAt As XmlAttribute = xNode.Attributes(CFORMATVERSIONATTR)
                    Dim CDataVer As New clsVersion(xAt.Value)
                    Return CDataVer.IsSupportable(CCURSTRIPDATAVERSION)
                Catch ex As Exception

                End Try
                Return False

            Catch ex As Exception
                Call PWDebug.ShowException(ex)
                Return False
            End Try
        End Function

        ''' <summary>Check access on stored data related to ToolStripsLayout. By using XMLFile-version.</summary>
        ''' <param name="filename">Fixed names for files with tooltip data.</param>
        ''' <returns>Test of version support.</returns>
        ''' <remarks></remarks>
        Private Shared Function IsValidToolStripsConfigFile(ByVal filename As String) As Boolean
            Try

                Call PWDebug.TraceIn()

                Dim xDoc As New XmlDocument
                Dim xnList As XmlNodeList

                ' load XML string into DOM parser
                Try
                    xDoc.Load(filename)
                Catch ex As Exception
                    Return False
                End Try

                ' extract Toolstrip configuration data of XML string
                xnList = xDoc.GetElementsByTagName(CTOOLSTRIPSCONFIGNODE)
                If xnList.Count = 1 Then
                    Return IsValidToolStripsNode(xnList.Item(0))
                Else
                    Return False
                End If

            Catch ex As Exception
                Call PWDebug.ShowException(ex)
                Return False
            End Try
        End Function

#End Region

#Region "Addin specific profile data"
        ''' <summary>
        ''' Hands each addin the information stored under its id. Returns True when there is nothing
        ''' to restore.
        ''' </summary>
        Public Function LoadAddinProfileInformation() As Boolean
            Try

                Call PWDebug.TraceIn()

                Dim xDoc As New XmlDocument
                Dim xnList As XmlNodeList
                Dim xnNode As XmlNode

                If Not Me.IsValidProfile Then
                    Return False
                End If

                ' extract addin profile information elements of profile
                If m_XMLString.Length > 0 Then

                    ' put XML string into DOM parser
                    Try
                        ' load XML string into DOM parser
                        xDoc.Load(New StringReader(m_XMLString))
                    Catch ex As Exception
                        Return False
                    End Try

                    ' extract node reffering to addin elements of profile
                    xnList = xDoc.GetElementsByTagName(CADDINSNODE)
                    If xnList.Count = 1 Then
                        xnNode = xnList.Item(0)

                        If IsValidAddinsNode(xnNode) Then
                            For Each XNchild As XmlNode In xnNode.ChildNodes
                                If XNchild.Name = CADDINNODE Then
                                    ' An Addin node without idSource stops processing with False.
                                    ' Addins handled before it keep their information.
                                    If XNchild.Attributes(CSRCIDATTR) Is Nothing Then
                                        Return False
                                    Else
                                        For Each addinW As clsAddinWrapper In ADDINCol
                                            ' Every loaded addin with this id receives the stored
                                            ' text. Only BeginSetInformation is called, so the
                                            ' method returns without waiting for the addins.
                                            If addinW.Addin.Id = XNchild.Attributes(CSRCIDATTR).Value Then
                                                Dim poinfo As JALREFEN.Interfaces.IQuaneVelProfileInformation = TryCast(addinW.Addin, JALREFEN.Interfaces.IQuaneVelProfileInformation)
                                                If poinfo IsNot Nothing Then
                                                    'For addins homogenous data verificatiom is set in addin itself
                                                    If XNchild.Attributes(CPROFILEINFOATTR) IsNot Nothing Then
                                                        poinfo.BeginSetInformation(XNchild.Attributes(CPROFILEINFOATTR).Value, Nothing, Nothing)
                                                    End If
                                                End If
                                            End If
                                        Next
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If

                Return True

            Catch ex As Exception
                Call PWDebug.ShowException(ex)
                Return False
            End Try

        End Function

        ''' <summary>
        ''' Writes one Addin node per addin that supplies profile information, keyed by addin id.
        ''' </summary>
        Private Shared Sub CaptureAddinProfileInformation(ByVal xmlWr As XmlTextWriter)
            Dim colClone As List(Of clsAddinWrapper)

            Try

                Call PWDebug.TraceIn()

                ' start addins data node
                'create clone for interators (protect from deleting from list
                colClone = New List(Of clsAddinWrapper)(ADDINCol)
                ' The Addins node and its version are written even when no addin supplies
                ' information.
                xmlWr.WriteStartElement(CADDINSNODE)
                xmlWr.WriteAttributeString(CFORMATVERSIONATTR, CCURADDINSDATAVERSION)

                'work with a clone of the internal collection to protect on deleting of the original
                With colClone.GetEnumerator
                    Dim addinW As clsAddinWrapper
                    Dim pHom As JALREFEN.Interfaces.IQuaneVelProfileInformation
                    While .MoveNext
                        addinW = .Current
                        pHom = TryCast(addinW.Addin, JALREFEN.Interfaces.IQuaneVelProfileInformation)
                        If pHom IsNot Nothing Then
                            ' EndGetInformation waits for the addin's answer. An addin returning
                            ' no IAsyncResult gets no Addin node.
                            Dim ls As IAsyncResult = pHom.BeginGetInformation(Nothing, Nothing)
                            If ls IsNot Nothing Then

                                xmlWr.WriteStartElement(CADDINNODE)
                                xmlWr.WriteAttributeString(CSRCIDATTR, addinW.Addin.Id)
                                xmlWr.WriteAttributeString(CPROFILEINFOATTR, pHom.EndGetInformation(ls))
                                xmlWr.WriteEndElement()
                            End If
                        End If
                    End While
                    .Dispose()
                End With

                ' end addins data node
                xmlWr.WriteEndElement()

                Call PWDebug.TraceOut()

            Catch ex As Exception
                Call PWDebug.ShowException(ex)
            End Try
        End Sub

        Private Shared Function IsValidAddinsNode(ByVal xNode As XmlNode) As Boolean

            Try

                Call PWDebug.TraceIn()

                Try
                    ' Same rule as the other checks: a missing or unparsable FormatVersion gives
                    ' False.
                    Dim xAt As XmlAttribute = xNode.Attributes(CFORMATVERSIONATTR)
                    Dim CDataVer As New clsVersion(xAt.Value)
                    Return CDataVer.IsSupportable(CCURADDINSDATAVERSION)
                Catch ex As Exception

                End Try
                Return False

            Catch ex As Exception
                Call PWDebug.ShowException(ex)
                Return False
            End Try
        End Function

#End Region

    End Class


End Namespace
