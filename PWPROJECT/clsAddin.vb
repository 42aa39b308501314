Imports System.Collections.ObjectModel
Imports JALREFEN.Classes
Imports JALREFEN.Enumerations
Imports JALREFEN.Interfaces
Imports PWUtil5

''' <summary>
''' The project add-in. The frame loads it through its PWADDIN registry entry; the project window
''' (frmProject) asks it, as an add-in of type ID_ADDIN_PROJECT, for the control that shows the
''' project tree. Its entries in the Project menu sort the children of the selected node; it also
''' shows the kernel's error log for the status bar's error indicator.
''' </summary>
Public Class clsAddin
    Inherits clsPWBase
    Implements IQuaneVelAddinKernel
    Implements IQuaneVelControlInformation

    ''' <summary>
    ''' Returned by IQuaneVelDescriptor_id as this add-in's class id.
    ''' </summary>
    Private Const CCLASSID_ADDIN As String = "{6A1C52E0-8D47-4E2B-9B35-0F7A4C61D2B8}"
    Private Const CCONTROL_CLASSNAME As String = "PWPROJECT.ctrlProject"
    ''' <summary>
    ''' The sort menu items carry these type-info strings, and BeginStartApplication tells the sort
    ''' direction apart by comparing against them.
    ''' </summary>
    Private Const CUISORTASCENDING As String = "####SORTASCENDING####"
    Private Const CUISORTDESCENDING As String = "####SORTDESCENDING####"
    ''' <summary>
    ''' Type info that BeginGetUserInterfaceInfo maps to the error log control.
    ''' </summary>
    Private Const CUIERRORLOG As String = "####ERRORLOG####"

    ''' <summary>
    ''' Nothing until BeginInitialise runs, so the start, terminate and menu methods need that call
    ''' first.
    ''' </summary>
    Private m_UIKernel As IQuaneVelUIKernel = Nothing
    ''' <summary>
    ''' Created in BeginInitialise; BeginSetLanguage and BeginGetMenu use it without a null check.
    ''' </summary>
    Private m_MainLanguage As clsLanguage = Nothing
    ''' <summary>
    ''' Holds the last id passed to BeginSetLanguage, and 0 before that.
    ''' </summary>
    Private m_LanguageId As Integer = 0

    Public Event MenuChangedEvent As EventHandler(Of JALREFEN.EventArgs.QuaneVelEventMenuChangedArgs) Implements IQuaneVelAddinKernel.MenuChangedEvent

#Region "Properties used by the project control"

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

    ''' <summary>
    ''' Every method that uses this helper finishes its work before returning; the value is wrapped
    ''' in an already completed result, which the End methods unwrap through AsyncResultFactory.
    ''' </summary>
    Private Shared Function Completed(Of T)(ByVal value As T, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult
        Dim ar As New AsyncResult(Of T)(callback, state)
        ar.SetAsCompleted(value, True)
        Return ar
    End Function

    Public ReadOnly Property AddinTyp() As QuaneVelEnumAddinTyp Implements IQuaneVelAddinKernel.AddinTyp
        Get
            Return QuaneVelEnumAddinTyp.ID_ADDIN_PROJECT
        End Get
    End Property

    Public ReadOnly Property Language() As Integer Implements IQuaneVelAddinKernel.Language
        Get
            Return m_LanguageId
        End Get
    End Property

    Public Function BeginInitialise(ByVal kernel As IQuaneVelUIKernel, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult Implements IQuaneVelAddinKernel.BeginInitialise
        ' The kernel is stored before the other steps, which read from it.
        m_UIKernel = kernel
        SharedVariables.Initialize(kernel.QuaneVelKernel)
        m_MainLanguage = New clsLanguage(kernel.SystemInformation, "PWLNG", "PWHLPGER.CHM")
        Return Completed(True, callback, state)
    End Function

    Public Function EndInitialise(ByVal asyncResult As IAsyncResult) As Boolean Implements IQuaneVelAddinKernel.EndInitialise
        Return AsyncResultFactory.EndActionBool(asyncResult)
    End Function

    Public Function BeginSetLanguage(ByVal languageid As Integer, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult Implements IQuaneVelAddinKernel.BeginSetLanguage
        ' The id is stored even though the language object receives it with True as well.
        m_LanguageId = languageid
        m_MainLanguage.SetLanguageLcid(languageid, True)
        Return Completed(True, callback, state)
    End Function

    Public Function EndSetLanguage(ByVal asyncResult As IAsyncResult) As Boolean Implements IQuaneVelAddinKernel.EndSetLanguage
        Return AsyncResultFactory.EndActionBool(asyncResult)
    End Function

    ''' <summary>
    ''' The Project menu gets the two sort entries; they have no window of their own, so the frame
    ''' hands a click back to BeginStartApplication.
    ''' </summary>
    Public Function BeginGetMenu(ByVal typ As QuaneVelEnumMenuTyp, ByVal node As IQuaneVelProjectNode, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult Implements IQuaneVelAddinKernel.BeginGetMenu
        Dim items As New List(Of QuaneVelMenuItem)
        ' Every other menu type gets an empty list, not Nothing.
        If typ = QuaneVelEnumMenuTyp.ID_MENU_PROJECT Then
            ' GetString takes a section, a key and a fallback text. The item carries
            ' PW_FRM_USERDEFINED and a sort marker, so a click comes back as that type info.
            items.Add(New QuaneVelMenuItem(False, m_MainLanguage.GetString("PWPROJECT", "SortAscending", "Projektknoten aufsteigend sortieren"), False, True, Nothing, Nothing, QuaneVelEnumUserinterfaceType.PW_FRM_USERDEFINED, CUISORTASCENDING))
            items.Add(New QuaneVelMenuItem(False, m_MainLanguage.GetString("PWPROJECT", "SortDescending", "Projektknoten absteigend sortieren"), False, True, Nothing, Nothing, QuaneVelEnumUserinterfaceType.PW_FRM_USERDEFINED, CUISORTDESCENDING))
        End If
        Return Completed(items.AsReadOnly, callback, state)
    End Function

    Public Function EndGetMenu(ByVal asyncResult As IAsyncResult) As ReadOnlyCollection(Of QuaneVelMenuItem) Implements IQuaneVelAddinKernel.EndGetMenu
        Return AsyncResultFactory.EndAction(Of ReadOnlyCollection(Of QuaneVelMenuItem))(asyncResult)
    End Function

    ''' <summary>
    ''' Sorts the children of the selected project node, or the nodes under the host when none is
    ''' selected; any other type info shows the add-in's window through the frame.
    ''' </summary>
    Public Function BeginStartApplication(ByVal typ As QuaneVelEnumUserinterfaceType, ByVal typinfo As String, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult Implements IQuaneVelAddinKernel.BeginStartApplication
        Select Case typinfo
            Case CUISORTASCENDING, CUISORTDESCENDING
                Dim kernel As IQuaneVelKernel = m_UIKernel.QuaneVelKernel
                Dim id As String = ""
                If kernel.SelectedProjectNode IsNot Nothing Then id = kernel.SelectedProjectNode.Id
                ' Begin and End are called back to back, so the sort runs synchronously on this
                ' call. The direction is True only for CUISORTASCENDING, and each sort gets a new
                ' guid.
                Dim res As Boolean = kernel.Project.EndSortProjectNodes(kernel.Project.BeginSortProjectNodes(clsGuid.GetGuid(False), id, typinfo = CUISORTASCENDING, Nothing, Nothing))
                ' Success returns the node id and failure returns ""; a successful sort with no
                ' selected node therefore also returns "".
                Return Completed(If(res, id, ""), callback, state)
            Case Else
                ' Both branches end through EndActionString in EndStartApplication, so the window
                ' path relies on BeginShowWindow's result unwrapping to a string.
                Return m_UIKernel.BeginShowWindow(clsGuid.GetGuid(False), Me, typ, typinfo, callback, state)
        End Select
    End Function

    Public Function EndStartApplication(ByVal asyncResult As IAsyncResult) As String Implements IQuaneVelAddinKernel.EndStartApplication
        Return AsyncResultFactory.EndActionString(asyncResult)
    End Function

    Public Function BeginTerminateApplication(ByVal refid As String, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult Implements IQuaneVelAddinKernel.BeginTerminateApplication
        Dim wnd As IQuaneVelWindow = m_UIKernel.GetWindow(refid)
        ' With no window for refid, AndAlso skips UnloadWindow and the result is False.
        Return Completed(wnd IsNot Nothing AndAlso AsyncActionHelper.UnloadWindow(wnd), callback, state)
    End Function

    Public Function EndTerminateApplication(ByVal asyncResult As IAsyncResult) As Boolean Implements IQuaneVelAddinKernel.EndTerminateApplication
        Return AsyncResultFactory.EndActionBool(asyncResult)
    End Function

    Public Function BeginUnload(ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult Implements IQuaneVelAddinKernel.BeginUnload
        ' Unloading does no work and always reports True.
        Return Completed(True, callback, state)
    End Function

    Public Function EndUnload(ByVal asyncResult As IAsyncResult) As Boolean Implements IQuaneVelAddinKernel.EndUnload
        Return AsyncResultFactory.EndActionBool(asyncResult)
    End Function

#End Region

#Region "IQuaneVelControlInformation"

    ''' <summary>
    ''' The project tree for the project window, the error log for its type info and the
    ''' information window; Nothing for any other window type.
    ''' </summary>
    Public Function BeginGetUserInterfaceInfo(ByVal typ As QuaneVelEnumUserinterfaceType, ByVal typinfo As String, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult Implements IQuaneVelControlInformation.BeginGetUserInterfaceInfo
        Dim info As QuaneVelUserInterfaceInformation = Nothing
        ' The type info is checked first, so the error log wins whatever the window type is.
        If typinfo = CUIERRORLOG Then
            info = New QuaneVelUserInterfaceInformation("PWPROJECT.ctrlErrorLog", QuaneVelEnumWindowDisplayTyp.ID_STANDARD)
        ElseIf typ = QuaneVelEnumUserinterfaceType.PW_FRM_PWPOWINDOW Then
            info = New QuaneVelUserInterfaceInformation(CCONTROL_CLASSNAME, QuaneVelEnumWindowDisplayTyp.ID_DOCKABLE)
        ElseIf typ = QuaneVelEnumUserinterfaceType.PW_FRM_ABOUT Then
            info = New QuaneVelUserInterfaceInformation("PWPROJECT.ctrlInfo", QuaneVelEnumWindowDisplayTyp.ID_MODAL_FIXEDBORDER)
        End If
        ' Window types with no match complete with Nothing.
        Return Completed(info, callback, state)
    End Function

    Public Function EndGetUserInterfaceInfo(ByVal asyncResult As IAsyncResult) As QuaneVelUserInterfaceInformation Implements IQuaneVelControlInformation.EndGetUserInterfaceInfo
        Return AsyncResultFactory.EndAction(Of QuaneVelUserInterfaceInformation)(asyncResult)
    End Function

#End Region

End Class
