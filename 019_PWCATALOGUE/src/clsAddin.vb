Imports System.Collections.ObjectModel
Imports JALREFEN.Classes
Imports JALREFEN.Enumerations
Imports JALREFEN.Interfaces
Imports PWUtil5

''' <summary>
''' The catalogue add-in. The frame loads it through its PWADDIN registry entry and asks it, as
''' the source of a window, for the control to show: the device catalogue control, in the mode
''' that the window's type info names (catalogue, add device, topology scan or administration).
''' </summary>
Public Class clsAddin
    Inherits clsPWBase
    Implements IQuaneVelAddinKernel
    Implements IQuaneVelControlInformation

    Private Const CCONTROL_CLASSNAME As String = "PWCATALOGUE.ctrlDeviceCatalogue"

    Private m_UIKernel As IQuaneVelUIKernel = Nothing
    Private m_MainLanguage As clsLanguage = Nothing
    Private m_LanguageId As Integer = 0

    Public Event MenuChangedEvent As EventHandler(Of JALREFEN.EventArgs.QuaneVelEventMenuChangedArgs) Implements IQuaneVelAddinKernel.MenuChangedEvent

#Region "Properties used by the catalogue control"

    Public ReadOnly Property PWPOUiKernel() As IQuaneVelUIKernel
        Get
            Return m_UIKernel
        End Get
    End Property

    Public ReadOnly Property MainLanguage() As clsLanguage
        Get
            Return m_MainLanguage
        End Get
    End Property

    ''' <summary>
    ''' The frame's system information (installation path, registry paths).
    ''' </summary>
    Public ReadOnly Property QuaneVel() As IQuaneVelSystemInformation
        Get
            Return m_UIKernel.SystemInformation
        End Get
    End Property

#End Region

#Region "IQuaneVelDescriptor"

    Protected Overrides ReadOnly Property IQuaneVelDescriptor_id() As String
        Get
            Return CCLASSID_ADDIN
        End Get
    End Property

    Protected Overrides ReadOnly Property IQuaneVelDescriptor_ObjectTyp() As QuaneVelEnumObjectTyp
        Get
            Return QuaneVelEnumObjectTyp.ID_PWADDIN
        End Get
    End Property

#End Region

#Region "IQuaneVelAddinKernel"

    Private Shared Function Completed(Of T)(ByVal value As T, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult
        Dim ar As New AsyncResult(Of T)(callback, state)
        ar.SetAsCompleted(value, True)
        Return ar
    End Function

    Public ReadOnly Property AddinTyp() As QuaneVelEnumAddinTyp Implements IQuaneVelAddinKernel.AddinTyp
        Get
            Return QuaneVelEnumAddinTyp.ID_ADDIN_CATALOGUE
        End Get
    End Property

    Public ReadOnly Property Language() As Integer Implements IQuaneVelAddinKernel.Language
        Get
            Return m_LanguageId
        End Get
    End Property

    ''' <summary>
    ''' Keeps the UI kernel, joins PWUtil5 to the frame's kernel (GUI thread invoker, debug log)
    ''' and opens the language files of the frame.
    ''' </summary>
    Public Function BeginInitialise(ByVal kernel As IQuaneVelUIKernel, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult Implements IQuaneVelAddinKernel.BeginInitialise
        m_UIKernel = kernel
        SharedVariables.Initialize(kernel.QuaneVelKernel)
        m_MainLanguage = New clsLanguage(kernel.SystemInformation, "PWLNG", "PWHLPGER.CHM")
        Return Completed(True, callback, state)
    End Function

    Public Function EndInitialise(ByVal asyncResult As IAsyncResult) As Boolean Implements IQuaneVelAddinKernel.EndInitialise
        Return AsyncResultFactory.EndActionBool(asyncResult)
    End Function

    Public Function BeginSetLanguage(ByVal languageid As Integer, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult Implements IQuaneVelAddinKernel.BeginSetLanguage
        m_LanguageId = languageid
        m_MainLanguage.SetLanguageLcid(languageid, True)
        Return Completed(True, callback, state)
    End Function

    Public Function EndSetLanguage(ByVal asyncResult As IAsyncResult) As Boolean Implements IQuaneVelAddinKernel.EndSetLanguage
        Return AsyncResultFactory.EndActionBool(asyncResult)
    End Function

    ''' <summary>
    ''' The catalogue adds no menu items.
    ''' </summary>
    Public Function BeginGetMenu(ByVal typ As QuaneVelEnumMenuTyp, ByVal node As IQuaneVelProjectNode, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult Implements IQuaneVelAddinKernel.BeginGetMenu
        Return Completed(New List(Of QuaneVelMenuItem)().AsReadOnly, callback, state)
    End Function

    Public Function EndGetMenu(ByVal asyncResult As IAsyncResult) As ReadOnlyCollection(Of QuaneVelMenuItem) Implements IQuaneVelAddinKernel.EndGetMenu
        Return AsyncResultFactory.EndAction(Of ReadOnlyCollection(Of QuaneVelMenuItem))(asyncResult)
    End Function

    ''' <summary>
    ''' Shows the add-in's window for the type through the frame; the result is the window id.
    ''' </summary>
    Public Function BeginStartApplication(ByVal typ As QuaneVelEnumUserinterfaceType, ByVal typinfo As String, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult Implements IQuaneVelAddinKernel.BeginStartApplication
        Return m_UIKernel.BeginShowWindow(clsGuid.GetGuid(False), Me, typ, typinfo, callback, state)
    End Function

    Public Function EndStartApplication(ByVal asyncResult As IAsyncResult) As String Implements IQuaneVelAddinKernel.EndStartApplication
        Return m_UIKernel.EndShowWindow(asyncResult)
    End Function

    ''' <summary>
    ''' Closes the window that BeginStartApplication opened; False when it is gone or refuses.
    ''' </summary>
    Public Function BeginTerminateApplication(ByVal refid As String, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult Implements IQuaneVelAddinKernel.BeginTerminateApplication
        Dim wnd As IQuaneVelWindow = m_UIKernel.GetWindow(refid)
        Return Completed(wnd IsNot Nothing AndAlso AsyncActionHelper.UnloadWindow(wnd), callback, state)
    End Function

    Public Function EndTerminateApplication(ByVal asyncResult As IAsyncResult) As Boolean Implements IQuaneVelAddinKernel.EndTerminateApplication
        Return AsyncResultFactory.EndActionBool(asyncResult)
    End Function

    Public Function BeginUnload(ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult Implements IQuaneVelAddinKernel.BeginUnload
        Return Completed(True, callback, state)
    End Function

    Public Function EndUnload(ByVal asyncResult As IAsyncResult) As Boolean Implements IQuaneVelAddinKernel.EndUnload
        Return AsyncResultFactory.EndActionBool(asyncResult)
    End Function

#End Region

#Region "IQuaneVelControlInformation"

    ''' <summary>
    ''' The catalogue control for the catalogue window and for the dialogs named by their type
    ''' info; Nothing for any other window type.
    ''' </summary>
    Public Function BeginGetUserInterfaceInfo(ByVal typ As QuaneVelEnumUserinterfaceType, ByVal typinfo As String, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult Implements IQuaneVelControlInformation.BeginGetUserInterfaceInfo
        Dim info As QuaneVelUserInterfaceInformation = Nothing
        Select Case typinfo
            Case CUIADDDEVICE, CUIADDDEVICETOPOLOGYSCAN, CUICATALOGUEADMIN
                info = New QuaneVelUserInterfaceInformation(CCONTROL_CLASSNAME, QuaneVelEnumWindowDisplayTyp.ID_MODAL_SIZINGBORDER)
            Case Else
                If typ = QuaneVelEnumUserinterfaceType.PW_FRM_PWPOWINDOW Then
                    info = New QuaneVelUserInterfaceInformation(CCONTROL_CLASSNAME, QuaneVelEnumWindowDisplayTyp.ID_DOCKABLE)
                End If
        End Select
        Return Completed(info, callback, state)
    End Function

    Public Function EndGetUserInterfaceInfo(ByVal asyncResult As IAsyncResult) As QuaneVelUserInterfaceInformation Implements IQuaneVelControlInformation.EndGetUserInterfaceInfo
        Return AsyncResultFactory.EndAction(Of QuaneVelUserInterfaceInformation)(asyncResult)
    End Function

#End Region

End Class
