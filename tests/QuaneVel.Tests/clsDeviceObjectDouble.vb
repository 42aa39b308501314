Imports System.Collections.ObjectModel
Imports System.Drawing
Imports System.Threading
Imports JALREFEN.Classes
Imports JALREFEN.Enumerations
Imports JALREFEN.EventArgs
Imports JALREFEN.Interfaces
Imports JALREFEN.Intern.Interfaces
Imports PWUtil5

''' <summary>
''' Test double of a device-object add-in, registered in the test settings and loaded by the frame
''' like any add-in: it offers a HART modem and a flowmeter that needs a HART parent, and keeps
''' each device in its node's persistent data.
''' </summary>
Public Class clsDeviceObjectDouble
    Implements IQuaneVelAddinKernel
    Implements IQuaneVelDeviceObjectInt

    ''' <summary>
    ''' Id the double reports as its own descriptor.
    ''' </summary>
    Public Const CID As String = "{D0B1E5C7-4F2A-4E8B-A6C3-17E9F0D2B5A4}"

    ''' <summary>
    ''' Wraps value in an AsyncResult that is completed before it is returned, with callback and
    ''' state passed on. Every Begin method of the double therefore returns a finished call, and its
    ''' End method reads the value through EndOf.
    ''' </summary>
    Private Shared Function Done(Of T)(ByVal value As T, Optional ByVal callback As AsyncCallback = Nothing, Optional ByVal state As Object = Nothing) As IAsyncResult
        Dim ar As New AsyncResult(Of T)(callback, state)
        ar.SetAsCompleted(value, True)
        Return ar
    End Function

    ''' <summary>
    ''' Casts back to the AsyncResult(Of T) that Done made. T must match Done's type argument,
    ''' otherwise the cast fails; EndScanDeviceCatalogue, for example, uses ReadOnlyCollection(Of
    ''' IQuaneVelCatalogueNode) because Done received nodes.AsReadOnly.
    ''' </summary>
    Private Shared Function EndOf(Of T)(ByVal ar As IAsyncResult) As T
        Return CType(ar, AsyncResult(Of T)).EndInvoke()
    End Function

    Public ReadOnly Property Id As String Implements IQuaneVelDescriptor.Id
        Get
            Return CID
        End Get
    End Property

    Public ReadOnly Property Version As String Implements IQuaneVelDescriptor.Version
        Get
            Return "1.0"
        End Get
    End Property

    Public ReadOnly Property ObjectTyp As QuaneVelEnumObjectTyp Implements IQuaneVelDescriptor.ObjectTyp
        Get
            ' Describes itself as a device object, not as a catalogue node.
            Return QuaneVelEnumObjectTyp.ID_PWDO
        End Get
    End Property

#Region "IQuaneVelDeviceObjectInt"

    ''' <summary>
    ''' Offers two types. The modem requires no protocol and supports HART, while the flowmeter
    ''' requires HART and supports none, which lets the flowmeter be placed below the modem.
    ''' </summary>
    Public Function BeginScanDeviceCatalogue(invokeid As String, canceltoken As CancellationToken, callback As AsyncCallback, state As Object) As IAsyncResult Implements IQuaneVelDeviceObjectInt.BeginScanDeviceCatalogue
        ' One HART protocol object serves both as the modem's supported protocol and as the
        ' flowmeter's required one.
        Dim hart As New QuaneVelProtocol("HART", "HART")
        Dim nodes As New List(Of IQuaneVelCatalogueNode)
        ' "{MODEM}" is the CatalogueId that the upload test replaces in a saved project file.
        nodes.Add(New clsCatalogueNodeDouble(Me, "{MODEM}", "HART Modem", New QuaneVelProtocol() {}, New QuaneVelProtocol() {hart}))
        nodes.Add(New clsCatalogueNodeDouble(Me, "{FLOWMETER}", "Flowmeter", New QuaneVelProtocol() {hart}, New QuaneVelProtocol() {}))
        Return Done(nodes.AsReadOnly, callback, state)
    End Function

    Public Function EndScanDeviceCatalogue(asyncResult As IAsyncResult) As ReadOnlyCollection(Of IQuaneVelCatalogueNode) Implements IQuaneVelDeviceObjectInt.EndScanDeviceCatalogue
        Return EndOf(Of ReadOnlyCollection(Of IQuaneVelCatalogueNode))(asyncResult)
    End Function

    Public Function BeginLoadProjectNode(invokeid As String, node As IQuaneVelProjectNode, callback As AsyncCallback, state As Object) As IAsyncResult Implements IQuaneVelDeviceObjectInt.BeginLoadProjectNode
        ' Writes data only when the node has none yet, and keeps data a node already carries. A
        ' node whose DeviceName is Flowmeter gets "device Flowmeter", for example.
        If node.EndGetPersistentData(node.BeginGetPersistentData(invokeid, Me, Nothing, Nothing)) = "" Then
            node.EndSetPersistentData(node.BeginSetPersistentData(invokeid, Me, "device " & node.DeviceName, Nothing, Nothing))
        End If
        Return Done(True, callback, state)
    End Function

    Public Function EndLoadProjectNode(asyncResult As IAsyncResult) As Boolean Implements IQuaneVelDeviceObjectInt.EndLoadProjectNode
        Return EndOf(Of Boolean)(asyncResult)
    End Function

    Public Function BeginUnloadProjectNode(invokeid As String, node As IQuaneVelProjectNode, remove As Boolean, callback As AsyncCallback, state As Object) As IAsyncResult Implements IQuaneVelDeviceObjectInt.BeginUnloadProjectNode
        ' Unloading always succeeds and leaves the persistent data alone, whatever remove says.
        Return Done(True, callback, state)
    End Function

    Public Function EndUnloadProjectNode(asyncResult As IAsyncResult) As Boolean Implements IQuaneVelDeviceObjectInt.EndUnloadProjectNode
        Return EndOf(Of Boolean)(asyncResult)
    End Function

    Public Function BeginConnectNode(invokeid As String, node As IQuaneVelProjectNode, verbose As Boolean, callback As AsyncCallback, state As Object) As IAsyncResult Implements IQuaneVelDeviceObjectInt.BeginConnectNode
        ' Connect, disconnect, upload and download each complete at once with True and do nothing
        ' with the node.
        Return Done(True, callback, state)
    End Function

    Public Function EndConnectNode(asyncResult As IAsyncResult) As Boolean Implements IQuaneVelDeviceObjectInt.EndConnectNode
        Return EndOf(Of Boolean)(asyncResult)
    End Function

    Public Function BeginDisconnectNode(invokeid As String, node As IQuaneVelProjectNode, verbose As Boolean, callback As AsyncCallback, state As Object) As IAsyncResult Implements IQuaneVelDeviceObjectInt.BeginDisconnectNode
        Return Done(True, callback, state)
    End Function

    Public Function EndDisconnectNode(asyncResult As IAsyncResult) As Boolean Implements IQuaneVelDeviceObjectInt.EndDisconnectNode
        Return EndOf(Of Boolean)(asyncResult)
    End Function

    Public Function BeginUploadNode(invokeid As String, node As IQuaneVelProjectNode, verbose As Boolean, callback As AsyncCallback, state As Object) As IAsyncResult Implements IQuaneVelDeviceObjectInt.BeginUploadNode
        Return Done(True, callback, state)
    End Function

    Public Function EndUploadNode(asyncResult As IAsyncResult) As Boolean Implements IQuaneVelDeviceObjectInt.EndUploadNode
        Return EndOf(Of Boolean)(asyncResult)
    End Function

    Public Function BeginDownloadNode(invokeid As String, node As IQuaneVelProjectNode, verbose As Boolean, callback As AsyncCallback, state As Object) As IAsyncResult Implements IQuaneVelDeviceObjectInt.BeginDownloadNode
        Return Done(True, callback, state)
    End Function

    Public Function EndDownloadNode(asyncResult As IAsyncResult) As Boolean Implements IQuaneVelDeviceObjectInt.EndDownloadNode
        Return EndOf(Of Boolean)(asyncResult)
    End Function

    Public Function BeginGetDiagnosis(invokeid As String, node As IQuaneVelProjectNode, callback As AsyncCallback, state As Object) As IAsyncResult Implements IQuaneVelDeviceObjectInt.BeginGetDiagnosis
        ' Every node reports MAINTENANCE_REQUIRED, whatever its data.
        Return Done(QuaneVelEnumProjectNodeDiagnosisState.MAINTENANCE_REQUIRED, callback, state)
    End Function

    Public Function EndGetDiagnosis(asyncResult As IAsyncResult) As QuaneVelEnumProjectNodeDiagnosisState Implements IQuaneVelDeviceObjectInt.EndGetDiagnosis
        Return EndOf(Of QuaneVelEnumProjectNodeDiagnosisState)(asyncResult)
    End Function

    Public Function BeginGetNodeMenu(typ As QuaneVelEnumMenuTyp, node As IQuaneVelProjectNode, callback As AsyncCallback, state As Object) As IAsyncResult Implements IQuaneVelDeviceObjectInt.BeginGetNodeMenu
        ' No node gets menu items from this double.
        Return Done(New List(Of QuaneVelMenuItem)().AsReadOnly, callback, state)
    End Function

    Public Function EndGetNodeMenu(asyncResult As IAsyncResult) As ReadOnlyCollection(Of QuaneVelMenuItem) Implements IQuaneVelDeviceObjectInt.EndGetNodeMenu
        Return EndOf(Of ReadOnlyCollection(Of QuaneVelMenuItem))(asyncResult)
    End Function

    ''' <summary>
    ''' The print stream of a device is an XML fragment with its tag name and its data.
    ''' </summary>
    Public Function BeginGetPrintStream(invokeid As String, node As IQuaneVelProjectNode, typ As QuaneVelEnumUserinterfaceType, typinfo As String, callback As AsyncCallback, state As Object) As IAsyncResult Implements IQuaneVelDeviceObjectInt.BeginGetPrintStream
        ' Reads the data written in BeginLoadProjectNode.
        Dim data As String = node.EndGetPersistentData(node.BeginGetPersistentData(invokeid, Me, Nothing, Nothing))
        ' Tag FT101 with data "device Flowmeter" gives <device tag="FT101">device
        ' Flowmeter</device>.
        Return Done("<device tag=""" & node.Tagname & """>" & data & "</device>", callback, state)
    End Function

    Public Function EndGetPrintStream(asyncResult As IAsyncResult) As String Implements IQuaneVelDeviceObjectInt.EndGetPrintStream
        Return EndOf(Of String)(asyncResult)
    End Function

#End Region

#Region "IQuaneVelAddinKernel"

    Public ReadOnly Property AddinTyp As QuaneVelEnumAddinTyp Implements IQuaneVelAddinKernel.AddinTyp
        Get
            ' Loaded as a general add-in.
            Return QuaneVelEnumAddinTyp.ID_ADDIN_GENERAL
        End Get
    End Property

    Public ReadOnly Property Language As Integer Implements IQuaneVelAddinKernel.Language
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Declared for the interface and never raised; the menu of the double never changes.
    ''' </summary>
    Public Event MenuChangedEvent As EventHandler(Of QuaneVelEventMenuChangedArgs) Implements IQuaneVelAddinKernel.MenuChangedEvent

    Public Function BeginGetMenu(typ As QuaneVelEnumMenuTyp, node As IQuaneVelProjectNode, callback As AsyncCallback, state As Object) As IAsyncResult Implements IQuaneVelAddinKernel.BeginGetMenu
        ' The double adds no items to the frame's menus.
        Return Done(New List(Of QuaneVelMenuItem)().AsReadOnly, callback, state)
    End Function

    Public Function EndGetMenu(asyncResult As IAsyncResult) As ReadOnlyCollection(Of QuaneVelMenuItem) Implements IQuaneVelAddinKernel.EndGetMenu
        Return EndOf(Of ReadOnlyCollection(Of QuaneVelMenuItem))(asyncResult)
    End Function

    Public Function BeginInitialise(kernel As IQuaneVelUIKernel, callback As AsyncCallback, state As Object) As IAsyncResult Implements IQuaneVelAddinKernel.BeginInitialise
        ' The kernel passed in is not kept, and initialising always succeeds.
        Return Done(True, callback, state)
    End Function

    Public Function EndInitialise(asyncResult As IAsyncResult) As Boolean Implements IQuaneVelAddinKernel.EndInitialise
        Return EndOf(Of Boolean)(asyncResult)
    End Function

    Public Function BeginSetLanguage(languageid As Integer, callback As AsyncCallback, state As Object) As IAsyncResult Implements IQuaneVelAddinKernel.BeginSetLanguage
        Return Done(True, callback, state)
    End Function

    Public Function EndSetLanguage(asyncResult As IAsyncResult) As Boolean Implements IQuaneVelAddinKernel.EndSetLanguage
        Return EndOf(Of Boolean)(asyncResult)
    End Function

    Public Function BeginStartApplication(typ As QuaneVelEnumUserinterfaceType, typinfo As String, callback As AsyncCallback, state As Object) As IAsyncResult Implements IQuaneVelAddinKernel.BeginStartApplication
        ' Completes at once with "" and opens no application.
        Return Done("", callback, state)
    End Function

    Public Function EndStartApplication(asyncResult As IAsyncResult) As String Implements IQuaneVelAddinKernel.EndStartApplication
        Return EndOf(Of String)(asyncResult)
    End Function

    Public Function BeginTerminateApplication(refid As String, callback As AsyncCallback, state As Object) As IAsyncResult Implements IQuaneVelAddinKernel.BeginTerminateApplication
        ' Terminating and unloading complete at once with True and release nothing.
        Return Done(True, callback, state)
    End Function

    Public Function EndTerminateApplication(asyncResult As IAsyncResult) As Boolean Implements IQuaneVelAddinKernel.EndTerminateApplication
        Return EndOf(Of Boolean)(asyncResult)
    End Function

    Public Function BeginUnload(callback As AsyncCallback, state As Object) As IAsyncResult Implements IQuaneVelAddinKernel.BeginUnload
        Return Done(True, callback, state)
    End Function

    Public Function EndUnload(asyncResult As IAsyncResult) As Boolean Implements IQuaneVelAddinKernel.EndUnload
        Return EndOf(Of Boolean)(asyncResult)
    End Function

#End Region

End Class

''' <summary>
''' A device type of the device-object double.
''' </summary>
Public Class clsCatalogueNodeDouble
    Implements IQuaneVelCatalogueNode

    ''' <summary>
    ''' Descriptor of the device object that offers this type, returned by DeviceObject.
    ''' </summary>
    Private ReadOnly m_DeviceObject As IQuaneVelDescriptor
    Private ReadOnly m_Id As String
    Private ReadOnly m_Name As String
    ''' <summary>
    ''' Protocols a parent must offer for this type. The array is wrapped read-only each time
    ''' RequiredProtocols is read.
    ''' </summary>
    Private ReadOnly m_Required() As QuaneVelProtocol
    ''' <summary>
    ''' Protocols this type offers to nodes placed below it, wrapped read-only by
    ''' SupportedProtocols.
    ''' </summary>
    Private ReadOnly m_Supported() As QuaneVelProtocol

    Public Sub New(deviceobject As IQuaneVelDescriptor, id As String, name As String, required() As QuaneVelProtocol, supported() As QuaneVelProtocol)
        m_DeviceObject = deviceobject
        m_Id = id
        m_Name = name
        m_Required = required
        m_Supported = supported
    End Sub

    Public ReadOnly Property Id As String Implements IQuaneVelDescriptor.Id
        Get
            Return m_Id
        End Get
    End Property

    Public ReadOnly Property Name As String Implements IQuaneVelCatalogueNode.Name
        Get
            Return m_Name
        End Get
    End Property

    Public ReadOnly Property Version As String Implements IQuaneVelDescriptor.Version
        Get
            Return "1.2"
        End Get
    End Property

    Public ReadOnly Property ObjectTyp As QuaneVelEnumObjectTyp Implements IQuaneVelDescriptor.ObjectTyp
        Get
            Return QuaneVelEnumObjectTyp.ID_PWCATALOGUENODE
        End Get
    End Property

    Public ReadOnly Property Changed As Boolean Implements IQuaneVelCatalogueNode.Changed
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property Description As String Implements IQuaneVelCatalogueNode.Description
        Get
            ' "Flowmeter" gives "Flowmeter device", for example.
            Return m_Name & " device"
        End Get
    End Property

    Public ReadOnly Property DeviceBitmap As Bitmap Implements IQuaneVelCatalogueNode.DeviceBitmap
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property DeviceObject As IQuaneVelDescriptor Implements IQuaneVelCatalogueNode.DeviceObject
        Get
            Return m_DeviceObject
        End Get
    End Property

    Public ReadOnly Property DeviceTypeId As String Implements IQuaneVelCatalogueNode.DeviceTypeId
        Get
            ' "{MODEM}" gives "{MODEM}-type".
            Return m_Id & "-type"
        End Get
    End Property

    Public ReadOnly Property FDTDeviceType As String Implements IQuaneVelCatalogueNode.FDTDeviceType
        Get
            Return "FDT"
        End Get
    End Property

    Public ReadOnly Property DeviceTypeVersion As String Implements IQuaneVelCatalogueNode.DeviceTypeVersion
        Get
            Return "2"
        End Get
    End Property

    Public ReadOnly Property DeviceTypeVersionDate As String Implements IQuaneVelCatalogueNode.DeviceTypeVersionDate
        Get
            Return "2020-01-01"
        End Get
    End Property

    Public ReadOnly Property DTMVersion As String Implements IQuaneVelCatalogueNode.DTMVersion
        Get
            Return "3"
        End Get
    End Property

    Public ReadOnly Property DTMVersionDate As String Implements IQuaneVelCatalogueNode.DTMVersionDate
        Get
            Return "2021-01-01"
        End Get
    End Property

    Public ReadOnly Property DTMId As String Implements IQuaneVelCatalogueNode.DTMId
        Get
            ' "{FLOWMETER}" gives "{FLOWMETER}-dtm".
            Return m_Id & "-dtm"
        End Get
    End Property

    Public ReadOnly Property Group As String Implements IQuaneVelCatalogueNode.Group
        Get
            Return "Flow"
        End Get
    End Property

    Public ReadOnly Property Icon As Icon Implements IQuaneVelCatalogueNode.Icon
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property PrivateNode As Boolean Implements IQuaneVelCatalogueNode.PrivateNode
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property ProgId As String Implements IQuaneVelCatalogueNode.ProgId
        Get
            Return "Vendor.Dtm"
        End Get
    End Property

    Public ReadOnly Property DtmRootPath As String Implements IQuaneVelCatalogueNode.DtmRootPath
        Get
            Return ""
        End Get
    End Property

    Public ReadOnly Property RequiredProtocols As ReadOnlyCollection(Of QuaneVelProtocol) Implements IQuaneVelCatalogueNode.RequiredProtocols
        Get
            Return Array.AsReadOnly(m_Required)
        End Get
    End Property

    Public ReadOnly Property SpecVersion As String Implements IQuaneVelCatalogueNode.SpecVersion
        Get
            Return "1.2.1"
        End Get
    End Property

    Public ReadOnly Property SupportedProtocols As ReadOnlyCollection(Of QuaneVelProtocol) Implements IQuaneVelCatalogueNode.SupportedProtocols
        Get
            Return Array.AsReadOnly(m_Supported)
        End Get
    End Property

    Public Function UseCaseSupported(usecase As QuaneVelEnumDeviceUseCase) As Boolean Implements IQuaneVelCatalogueNode.UseCaseSupported
        ' Every use case except ID_IS_GENERIC is reported as supported.
        Return usecase <> QuaneVelEnumDeviceUseCase.ID_IS_GENERIC
    End Function

    Public ReadOnly Property Vendor As String Implements IQuaneVelCatalogueNode.Vendor
        Get
            Return "Sample Instruments"
        End Get
    End Property

    Public ReadOnly Property Visible As Boolean Implements IQuaneVelCatalogueNode.Visible
        Get
            ' Always visible; the setter below throws.
            Return True
        End Get
    End Property

    ''' <summary>
    ''' These events are declared for the interfaces and never raised.
    ''' </summary>
    Public Event ChangedEvent As EventHandler(Of QuaneVelEventBaseArgs) Implements IQuaneVelCatalogueNode.ChangedEvent
    Public Event SetVisibleEvent As EventHandler(Of QuaneVelEventActionBaseArgs) Implements IQuaneVelCatalogueNode.SetVisibleEvent
    Public Event VisibleEvent As EventHandler(Of QuaneVelEventBaseArgs) Implements IQuaneVelCatalogueNode.VisibleEvent
    Public Event GetPersistentDataEvent As EventHandler(Of QuaneVelEventActionPersistentDataArgs) Implements IQuaneVelNodePersistentData.GetPersistentDataEvent
    Public Event SetPersistentDataEvent As EventHandler(Of QuaneVelEventActionBaseArgs) Implements IQuaneVelNodePersistentData.SetPersistentDataEvent

    Public Function BeginSetVisible(invokeid As String, visible As Boolean, callback As AsyncCallback, state As Object) As IAsyncResult Implements IQuaneVelCatalogueNode.BeginSetVisible
        ' Visibility cannot be changed on these types, so both halves throw NotSupportedException.
        Throw New NotSupportedException()
    End Function

    Public Function EndSetVisible(asyncResult As IAsyncResult) As Boolean Implements IQuaneVelCatalogueNode.EndSetVisible
        Throw New NotSupportedException()
    End Function

    Public Function BeginGetPersistentData(invokeid As String, Descriptor As IQuaneVelDescriptor, callback As AsyncCallback, state As Object) As IAsyncResult Implements IQuaneVelNodePersistentData.BeginGetPersistentData
        ' A catalogue type of the double keeps no persistent data, so all four persistent-data
        ' methods throw NotSupportedException.
        Throw New NotSupportedException()
    End Function

    Public Function EndGetPersistentData(asyncResult As IAsyncResult) As String Implements IQuaneVelNodePersistentData.EndGetPersistentData
        Throw New NotSupportedException()
    End Function

    Public Function BeginSetPersistentData(invokeid As String, Descriptor As IQuaneVelDescriptor, data As String, callback As AsyncCallback, state As Object) As IAsyncResult Implements IQuaneVelNodePersistentData.BeginSetPersistentData
        Throw New NotSupportedException()
    End Function

    Public Function EndSetPersistentData(asyncResult As IAsyncResult) As Boolean Implements IQuaneVelNodePersistentData.EndSetPersistentData
        Throw New NotSupportedException()
    End Function

End Class
