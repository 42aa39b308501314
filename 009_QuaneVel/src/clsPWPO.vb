Imports System.Collections.ObjectModel
Imports System.Threading
Imports JALREFEN
Imports JALREFEN.Enumerations
Imports JALREFEN.EventArgs
Imports JALREFEN.Exceptions
Imports JALREFEN.Interfaces
Imports PWUtil5

Namespace QuaneVel
''' <summary>
''' The UI kernel of the frame (PWPO). It is made in MainPW before the business kernel is loaded,
''' handed to the kernel and the add-ins, and keeps the list of open windows. Windows, message
''' boxes, progress and asynchronous actions are shown through it on the GUI thread.
''' </summary>
Public Class clsPWPO
    Inherits clsPWBase
    Implements IQuaneVelUIKernel
    Implements IQuaneVelUIKernelAction
    Implements IQuaneVelGUIThreadInvoker
    Implements IQuaneVelProgramParameter
    Implements IPWLanguage
    Implements JALREFEN.Intern.Interfaces.IQuaneVelUIKernelInt

#Region " Member "
    ''' <summary>
    ''' Set once by the constructor and handed out unchanged by the SystemInformation property;
    ''' nothing else in this class reads or replaces it.
    ''' </summary>
    Private m_SystemInformation As IQuaneVelSystemInformation
    ' Created on the GUI thread, so its handle marshals calls to that thread.
    Private m_InvokeControl As Control
    ''' <summary>
    ''' Registry of the windows this kernel knows about. AddWindow and RemoveWindow change it under
    ''' m_LockObject, and WindowCollection copies it under the same lock, so outside code only ever
    ''' sees snapshots and never the live list.
    ''' </summary>
    Private m_WindowCol As New List(Of IQuaneVelWindow)
    ''' <summary>
    ''' Guards m_WindowCol only. The window load and unload events are raised after the lock is
    ''' released, so their handlers run without holding it.
    ''' </summary>
    Private m_LockObject As New Object
#End Region

#Region " Events "
    Public Event SetExternalControlEvent As EventHandler(Of QuaneVelEventSetExternalControlArgs) Implements IQuaneVelUIKernel.SetExternalControlEvent
    Public Event InitialiseFinishedEvent As EventHandler(Of QuaneVelEventBaseArgs) Implements IQuaneVelUIKernel.InitialiseFinishedEvent
    Public Event PrepareUIKernelUnload As EventHandler(Of QuaneVelEventCancelBaseArgs) Implements IQuaneVelUIKernel.PrepareUIKernelUnload
    Public Event ShowDeviceMenuEvent As EventHandler(Of QuaneVelEventActionProjectNodeArgs) Implements IQuaneVelUIKernel.ShowDeviceMenuEvent
    ''' <summary>
    ''' The UI actions below raise their events in pairs: the ...ValidEvent is raised first with
    ''' args whose Cancel a handler may set to stop the action, and the plain event is raised
    ''' afterwards with the outcome. When a handler cancels, the second event is not raised.
    ''' </summary>
    Public Event ShowMessageBoxValidEvent As EventHandler(Of QuaneVelEventShowMessageBoxValidArgs) Implements IQuaneVelUIKernel.ShowMessageBoxValidEvent
    Public Event ShowMessageBoxEvent As EventHandler(Of QuaneVelEventActionShowMessageBoxArgs) Implements IQuaneVelUIKernel.ShowMessageBoxEvent
    Public Event ShowModalWindowValidEvent As EventHandler(Of QuaneVelEventShowWindowValidArgs) Implements IQuaneVelUIKernel.ShowModalWindowValidEvent
    Public Event ShowModalWindowEvent As EventHandler(Of QuaneVelEventActionShowWindowArgs) Implements IQuaneVelUIKernel.ShowModalWindowEvent
    Public Event ShowNonModalProgressWindowValidEvent As EventHandler(Of QuaneVelEventShowProgressWindowValidArgs) Implements IQuaneVelUIKernel.ShowNonModalProgressWindowValidEvent
    Public Event ShowNonModalProgressWindowEvent As EventHandler(Of QuaneVelEventActionShowProgressWindowArgs) Implements IQuaneVelUIKernel.ShowNonModalProgressWindowEvent
    Public Event ShowPlantNodeMenuEvent As EventHandler(Of QuaneVelEventActionPlantNodeArgs) Implements IQuaneVelUIKernel.ShowPlantNodeMenuEvent
    Public Event ProgressEvent As EventHandler(Of QuaneVelEventProgressArgs) Implements IQuaneVelUIKernel.ProgressEvent
    Public Event SetExternalProgressWindow As EventHandler(Of QuaneVelEventSetExternalProgressWindowArgs) Implements IQuaneVelUIKernel.SetExternalProgressWindow
    Public Event ShowProgressWindowValidEvent As EventHandler(Of QuaneVelEventShowProgressWindowValidArgs) Implements IQuaneVelUIKernel.ShowProgressWindowValidEvent
    Public Event ShowProgressWindowEvent As EventHandler(Of QuaneVelEventActionShowProgressWindowArgs) Implements IQuaneVelUIKernel.ShowProgressWindowEvent
    Public Event ShowWindowValidEvent As EventHandler(Of QuaneVelEventShowWindowValidArgs) Implements IQuaneVelUIKernel.ShowWindowValidEvent
    Public Event ShowWindowEvent As EventHandler(Of QuaneVelEventActionShowWindowArgs) Implements IQuaneVelUIKernel.ShowWindowEvent
    Public Event SingelInstanceReloadedEvent As EventHandler(Of QuaneVelEventSingleInstanceReloadedArgs) Implements IQuaneVelUIKernel.SingelInstanceReloadedEvent
    Public Event StartAsyncActionEvent As EventHandler(Of QuaneVelEventActionStartAsyncActionArgs) Implements IQuaneVelUIKernel.StartAsyncActionEvent
    Public Event WindowLoadEvent As EventHandler(Of QuaneVelEventWindowArgs) Implements IQuaneVelUIKernel.WindowLoadEvent
    Public Event WindowUnloadEvent As EventHandler(Of QuaneVelEventWindowArgs) Implements IQuaneVelUIKernel.WindowUnloadEvent
    Public Event DoProjectNodeActionEvent As EventHandler(Of QuaneVelEventActionBaseArgs) Implements IQuaneVelUIKernelAction.DoProjectNodeActionEvent
    Public Event ExchangeProjectNodeEvent As EventHandler(Of QuaneVelEventActionProjectNodeArgs) Implements IQuaneVelUIKernelAction.ExchangeProjectNodeEvent
    Public Event SetParameterValidEvent As EventHandler(Of QuaneVelEventProgramParameterValidArgs) Implements IQuaneVelProgramParameter.SetParameterValidEvent
    Public Event SetParameterEvent As EventHandler(Of QuaneVelEventActionProgramParameterArgs) Implements IQuaneVelProgramParameter.SetParameterEvent
#End Region

#Region " Constructor "
    ''' <summary>
    ''' Must run on the thread that will pump the GUI messages. Every Invoke and BeginInvoke of this
    ''' class goes through m_InvokeControl to the thread that created its handle.
    ''' </summary>
    Public Sub New(ByVal systeminformation As IQuaneVelSystemInformation)
        MyBase.New()
        m_SystemInformation = systeminformation
        ' The control is never shown or parented. It serves only as the target that Control.Invoke
        ' and Control.BeginInvoke marshal to.
        m_InvokeControl = New Control
        ' Reading the handle creates it on this (the GUI) thread.
        Dim h As IntPtr = m_InvokeControl.Handle
    End Sub

    ''' <summary>
    ''' Only the managed clean-up depends on disposing. The windows in the list are not disposed
    ''' here, only forgotten. After this, m_InvokeControl is Nothing, so the invoker members must
    ''' not be called any more.
    ''' </summary>
    Protected Overrides Function Dispose(ByVal disposing As Boolean) As Boolean
        If disposing Then
            ' Unregisters from MainLanguage, which Initialize registered with, so that a later
            ' language change no longer calls Update on a disposed kernel.
            MainLanguage.Remove(Me)
            m_WindowCol.Clear()
            If m_InvokeControl IsNot Nothing Then
                m_InvokeControl.Dispose()
                m_InvokeControl = Nothing
            End If
        End If
        ' The base class decides the returned value; this override only adds its own clean-up in
        ' front of it.
        Return MyBase.Dispose(disposing)
    End Function
#End Region

#Region " Frame functions "
    ''' <summary>
    ''' Called once the kernel is up, before the add-ins are loaded.
    ''' </summary>
    Public Sub Initialize()
        ' Registers this kernel so that a language change reaches Update, which passes it on to
        ' the open windows. Dispose undoes this registration.
        MainLanguage.Add(Me)
    End Sub

    ''' <summary>
    ''' The duplicate check and the add happen inside one lock, so two threads adding the same
    ''' window cannot both succeed. A window that is already registered returns early without a
    ''' second WindowLoadEvent.
    ''' </summary>
    Public Sub AddWindow(ByVal invokeid As String, ByVal window As IQuaneVelWindow)
        SyncLock m_LockObject
            ' Exit Sub inside SyncLock still releases the lock, because SyncLock is a Try/Finally
            ' around the monitor.
            If m_WindowCol.Contains(window) Then Exit Sub
            m_WindowCol.Add(window)
        End SyncLock
        ' Raised outside the lock, with the caller's invokeid, so handlers may call
        ' WindowCollection or RemoveWindow from other threads without waiting on the lock.
        RaiseEvent WindowLoadEvent(Me, New QuaneVelEventWindowArgs(invokeid, window))
    End Sub

    ''' <summary>
    ''' List.Remove returns False when the window was never added or was already removed. In that
    ''' case no WindowUnloadEvent is raised, so a double RemoveWindow raises only one event.
    ''' </summary>
    Public Sub RemoveWindow(ByVal window As IQuaneVelWindow)
        SyncLock m_LockObject
            If Not m_WindowCol.Remove(window) Then Exit Sub
        End SyncLock
        ' The invoke id of the removal is not known here, so the event args carry an empty string
        ' in its place.
        RaiseEvent WindowUnloadEvent(Me, New QuaneVelEventWindowArgs("", window))
    End Sub

    ''' <summary>
    ''' Linear search through ADDINCol in its own order, returning the first match. Wrappers whose
    ''' Addin is Nothing are skipped even when their id matches. The result is Nothing when ADDINCol
    ''' is Nothing or nothing matches.
    ''' </summary>
    Public Function GetAddinWrapper(ByVal id As String) As clsAddinWrapper
        If ADDINCol IsNot Nothing Then
            For Each aw As clsAddinWrapper In ADDINCol
                ' Mono's registry gives the GUID section names in lower case.
                If aw.Addin IsNot Nothing AndAlso String.Equals(aw.AddinDesc.Id, id, StringComparison.OrdinalIgnoreCase) Then
                    Return aw
                End If
            Next
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Asks the kernel and the add-ins whether the changed program parameters may be taken. On a
    ''' veto every parameter goes back to its last value.
    ''' </summary>
    Public Function ValidateProgamParameterUpdate() As Boolean
        ' When this runs, the parameters already hold their new values, set for example by
        ' ActionSetParameter, so the XML passed to the handlers is the proposed state. Each call
        ' gets a fresh guid as its invoke id.
        Dim e As New QuaneVelEventProgramParameterValidArgs(clsGuid.GetGuid(False), GetParameterXml())
        RaiseEvent SetParameterValidEvent(Me, e)
        ' On a veto, the toolbar parameters are restored as well as the program parameters. This
        ' keeps both lists at their last accepted values, and nothing is written to the registry.
        If e.Cancel Then
            For Each p As clsProgramParameter In ProgramParameterList.Values
                p.RestoreParameter()
            Next
            For Each p As clsProgramParameter In ProgramParameterToolbarList.Values
                p.RestoreParameter()
            Next
            Return False
        End If
        ' Only ProgramParameterList is written to the registry on success.
        ' ProgramParameterToolbarList takes part in the rollback above but is not saved here.
        For Each p As clsProgramParameter In ProgramParameterList.Values
            p.SaveToRegistry()
        Next
        ' The accepted state is announced only after it has been saved, so handlers of
        ' SetParameterEvent see persisted values.
        RaiseSetParameterEvent()
        Return True
    End Function

    Public Sub RaiseSetParameterEvent()
        ' Raised with a fresh guid, a success flag of True and the same XML that Parameter
        ' returns. Because it is public, callers can re-announce the current parameters without
        ' going through validation.
        RaiseEvent SetParameterEvent(Me, New QuaneVelEventActionProgramParameterArgs(clsGuid.GetGuid(False), True, Nothing, GetParameterXml()))
    End Sub

    Public Sub InitializedFinished()
        ' Only forwards the signal with empty base args. Which step counts as initialisation
        ' finished is decided by the caller.
        RaiseEvent InitialiseFinishedEvent(Me, New QuaneVelEventBaseArgs)
    End Sub

    Public Sub SetProgress(ByVal progress As Single)
        ' The value is passed through as given; no range check or scaling happens here.
        RaiseEvent ProgressEvent(Me, New QuaneVelEventProgressArgs(progress))
    End Sub

    ''' <summary>
    ''' Returns False when a handler of PrepareUIKernelUnload cancels the unload.
    ''' </summary>
    Public Function PrepareUnload() As Boolean Implements JALREFEN.Intern.Interfaces.IQuaneVelUIKernelInt.PrepareUnload
        ' All handlers of PrepareUIKernelUnload receive the same args object, so the unload is
        ' refused when Cancel is set on it once the event has run.
        Dim e As New QuaneVelEventCancelBaseArgs(clsGuid.GetGuid(False))
        RaiseEvent PrepareUIKernelUnload(Me, e)
        Return Not e.Cancel
    End Function

    ''' <summary>
    ''' A second start handed its command line to this instance.
    ''' </summary>
    Public Sub DoOnSingleInstanceActivatedCallback(ByVal cmdline As String)
        ' The command line of the second start is forwarded unchanged. Parsing it is left to the
        ' handlers of SingelInstanceReloadedEvent.
        RaiseEvent SingelInstanceReloadedEvent(Me, New QuaneVelEventSingleInstanceReloadedArgs(cmdline))
    End Sub

    ''' <summary>
    ''' Wraps each parameter's fragment, in list order, in one programParameter root. With no list,
    ''' the result is just the empty root element. ActionSetParameter reads the same shape back, by
    ''' element and attribute name.
    ''' </summary>
    Private Function GetParameterXml() As String
        Dim sb As New System.Text.StringBuilder
        sb.Append("<programParameter>")
        If ProgramParameterList IsNot Nothing Then
            For Each p As clsProgramParameter In ProgramParameterList.Values
                sb.Append(p.GetXmlFragment())
            Next
        End If
        sb.Append("</programParameter>")
        Return sb.ToString
    End Function
#End Region

#Region " IQuaneVelDescriptor "
    Protected Overrides ReadOnly Property IQuaneVelDescriptor_id() As String
        Get
            ' The same constant is returned through ID, which is the key this kernel is known by
            ' in MainLanguage.
            Return GlobalConsts.CCLASSID_PWPO
        End Get
    End Property

    Protected Overrides ReadOnly Property IQuaneVelDescriptor_ObjectTyp() As QuaneVelEnumObjectTyp
        Get
            Return QuaneVelEnumObjectTyp.ID_PWPO
        End Get
    End Property
#End Region

#Region " IPWLanguage "
    ''' <summary>
    ''' Iterates WindowCollection, which is a copy, so windows that open or close while a window
    ''' updates do not disturb the loop.
    ''' </summary>
    Public Sub Update() Implements IPWLanguage.Update
        For Each w As IQuaneVelWindow In WindowCollection
            ' MainForm is left out even when it is registered and implements IPWLanguage. Only the
            ' other language-aware windows are updated from here.
            If TypeOf w Is IPWLanguage AndAlso w IsNot MainForm Then
                CType(w, IPWLanguage).Update()
            End If
        Next
    End Sub

    Public ReadOnly Property ID() As String Implements IPWLanguage.ID
        Get
            ' Reuses the descriptor id, so the language id and the descriptor id of the kernel are
            ' always the same string.
            Return IQuaneVelDescriptor_id
        End Get
    End Property
#End Region

#Region " IQuaneVelGUIThreadInvoker "
    ''' <summary>
    ''' Queues the delegate on the GUI thread and returns at once. The returned IAsyncResult can be
    ''' passed to the control's EndInvoke to wait for it.
    ''' </summary>
    Public Function BeginInvoke(ByVal dlgt As System.Delegate) As System.IAsyncResult Implements IQuaneVelGUIThreadInvoker.BeginInvoke
        Return m_InvokeControl.BeginInvoke(dlgt)
    End Function

    Public Function BeginInvoke(ByVal dlgt As System.Delegate, ByVal ParamArray args() As Object) As System.IAsyncResult Implements IQuaneVelGUIThreadInvoker.BeginInvoke
        Return m_InvokeControl.BeginInvoke(dlgt, args)
    End Function

    ''' <summary>
    ''' Blocks until the delegate has run on the GUI thread and returns its result. When called on
    ''' that thread itself, Control.Invoke runs the delegate directly.
    ''' </summary>
    Public Function Invoke(ByVal dlgt As System.Delegate) As Object Implements IQuaneVelGUIThreadInvoker.Invoke
        Return m_InvokeControl.Invoke(dlgt)
    End Function

    Public Function Invoke(ByVal dlgt As System.Delegate, ByVal ParamArray args() As Object) As Object Implements IQuaneVelGUIThreadInvoker.Invoke
        Return m_InvokeControl.Invoke(dlgt, args)
    End Function

    Public ReadOnly Property InvokeRequired() As Boolean Implements IQuaneVelGUIThreadInvoker.InvokeRequired
        Get
            ' True when the calling thread is not the one that created m_InvokeControl, which is
            ' the thread that ran the constructor.
            Return m_InvokeControl.InvokeRequired
        End Get
    End Property
#End Region

#Region " IQuaneVelUIKernel: properties "
    Public ReadOnly Property Action() As IQuaneVelUIKernelAction Implements IQuaneVelUIKernel.Action
        Get
            ' Action, GUIThreadInvoker and ProgramParameter all return this same object, seen
            ' through a different interface.
            Return Me
        End Get
    End Property

    Public ReadOnly Property AddinCollection() As ReadOnlyCollection(Of IQuaneVelAddinKernel) Implements IQuaneVelUIKernel.AddinCollection
        Get
            ' Built anew on each read from the wrappers whose Addin is loaded, in ADDINCol order.
            ' Changes to ADDINCol after the read do not show in the returned collection.
            Dim col As New List(Of IQuaneVelAddinKernel)
            If ADDINCol IsNot Nothing Then
                For Each aw As clsAddinWrapper In ADDINCol
                    If aw.Addin IsNot Nothing Then col.Add(aw.Addin)
                Next
            End If
            Return col.AsReadOnly
        End Get
    End Property

    Public Function GetAddin(ByVal id As String) As IQuaneVelAddinKernel Implements IQuaneVelUIKernel.GetAddin
        ' Uses the same case-insensitive search as GetAddinWrapper, so it returns Nothing both for
        ' an unknown id and for an add-in that is not loaded.
        Dim aw As clsAddinWrapper = GetAddinWrapper(id)
        If aw Is Nothing Then Return Nothing
        Return aw.Addin
    End Function

    Public Function GetWindow(ByVal id As String) As IQuaneVelWindow Implements IQuaneVelUIKernel.GetWindow
        ' Searches a snapshot and returns the first window with an equal Id, or Nothing when none
        ' matches.
        For Each w As IQuaneVelWindow In WindowCollection
            If w.Id = id Then Return w
        Next
        Return Nothing
    End Function

    Public ReadOnly Property WindowCollection() As ReadOnlyCollection(Of IQuaneVelWindow) Implements IQuaneVelUIKernel.WindowCollection
        Get
            SyncLock m_LockObject
                ' The copy is made under the lock, so a caller can enumerate it while other
                ' threads add or remove windows. The copy does not follow later changes.
                Return New List(Of IQuaneVelWindow)(m_WindowCol).AsReadOnly
            End SyncLock
        End Get
    End Property

    Public ReadOnly Property GUIThreadInvoker() As IQuaneVelGUIThreadInvoker Implements IQuaneVelUIKernel.GUIThreadInvoker
        Get
            Return Me
        End Get
    End Property

    Public ReadOnly Property Language() As Integer Implements IQuaneVelUIKernel.Language
        Get
            ' The LCID of the language currently selected in MainLanguage, read anew on each call.
            Return MainLanguage.SelectedLCID
        End Get
    End Property

    Public ReadOnly Property QuaneVelKernel() As IQuaneVelKernel Implements IQuaneVelUIKernel.QuaneVelKernel
        Get
            Return SOLRIREL
        End Get
    End Property

    Public ReadOnly Property ProgramParameter() As IQuaneVelProgramParameter Implements IQuaneVelUIKernel.ProgramParameter
        Get
            Return Me
        End Get
    End Property

    Public ReadOnly Property SystemInformation() As IQuaneVelSystemInformation Implements IQuaneVelUIKernel.SystemInformation
        Get
            Return m_SystemInformation
        End Get
    End Property
#End Region

#Region " IQuaneVelUIKernel: window control "
    ''' <summary>
    ''' Runs the work that BeginGetWindowControl hands to AsyncResultFactory.StartAction. The state
    ''' is the parameter bundle built there: Result1 is the source, Result2 the user-interface type
    ''' and Result3 the type info.
    ''' </summary>
    Private Sub ActionGetWindowControl(ByVal state As Object)
        Dim par As ActionParameterResult3(Of IQuaneVelDescriptor, QuaneVelEnumUserinterfaceType, String) = CType(state, ActionParameterResult3(Of IQuaneVelDescriptor, QuaneVelEnumUserinterfaceType, String))
        Dim result As AsyncResult(Of IQuaneVelWindow) = CType(par.AsyncResult, AsyncResult(Of IQuaneVelWindow))
        Try
            Dim container As New ctrlEmbeddeControlContainer(par.Result1, par.Result2, par.Result3)
            ' When LoadPWControl fails, the container is disposed and never registered. The caller
            ' then gets Nothing as the window rather than an exception.
            If container.LoadPWControl() Then
                AddWindow(par.InvokeId, container)
                result.SetAsCompleted(container, False)
            Else
                container.Dispose()
                result.SetAsCompleted(CType(Nothing, IQuaneVelWindow), False)
            End If
        Catch ex As Exception
            ' Any exception is stored in the result instead of being thrown here, so it reaches
            ' whoever ends the asynchronous call.
            result.SetAsCompleted(ex, False)
        End Try
    End Sub

    Public Function BeginGetWindowControl(ByVal src As IQuaneVelDescriptor, ByVal uityp As QuaneVelEnumUserinterfaceType, ByVal typinfo As String, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult Implements IQuaneVelUIKernel.BeginGetWindowControl
        ' This interface method takes no invoke id, so a fresh guid is created to identify the
        ' action and its WindowLoadEvent.
        Dim par As New ActionParameterResult3(Of IQuaneVelDescriptor, QuaneVelEnumUserinterfaceType, String)(New AsyncResult(Of IQuaneVelWindow)(callback, state), clsGuid.GetGuid(False), src, uityp, typinfo)
        Return AsyncResultFactory.StartAction(par, AddressOf ActionGetWindowControl, Me)
    End Function

    Public Function EndGetWindowControl(ByVal asyncResult As IAsyncResult) As IQuaneVelWindow Implements IQuaneVelUIKernel.EndGetWindowControl
        Return AsyncResultFactory.EndAction(Of IQuaneVelWindow)(asyncResult)
    End Function
#End Region

#Region " IQuaneVelUIKernel: menus "
    Public Function BeginShowDeviceMenu(ByVal invokeid As String, ByVal node As IQuaneVelProjectNode, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult Implements IQuaneVelUIKernel.BeginShowDeviceMenu
        ' Unlike the other Begin methods, this one does not use StartAction. The result is handed
        ' to MainForm.ShowDevicePopup, queued on the GUI thread, and it is there that the result
        ' is completed.
        Dim result As New AsyncResult(Of Boolean)(callback, state)
        BeginInvoke(New Action(Of AsyncResult(Of Boolean), IQuaneVelProjectNode)(AddressOf MainForm.ShowDevicePopup), result, node)
        ' Raised right after the popup has been queued, usually before it is shown. The success
        ' flag is always True and does not reflect the user's choice.
        RaiseEvent ShowDeviceMenuEvent(Me, New QuaneVelEventActionProjectNodeArgs(invokeid, True, Nothing, node))
        Return result
    End Function

    Public Function EndShowDeviceMenu(ByVal asyncResult As IAsyncResult) As Boolean Implements IQuaneVelUIKernel.EndShowDeviceMenu
        Return AsyncResultFactory.EndActionBool(asyncResult)
    End Function

    Public Function BeginShowPlantNodeMenu(ByVal invokeid As String, ByVal node As IQuaneVelPlantNode, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult Implements IQuaneVelUIKernel.BeginShowPlantNodeMenu
        ' Same scheme as BeginShowDeviceMenu: MainForm.ShowPlantPopup owns the completion of the
        ' result, and the event is raised at once with a success flag of True.
        Dim result As New AsyncResult(Of Boolean)(callback, state)
        BeginInvoke(New Action(Of AsyncResult(Of Boolean), IQuaneVelPlantNode)(AddressOf MainForm.ShowPlantPopup), result, node)
        RaiseEvent ShowPlantNodeMenuEvent(Me, New QuaneVelEventActionPlantNodeArgs(invokeid, True, Nothing, node))
        Return result
    End Function

    Public Function EndShowPlantNodeMenu(ByVal asyncResult As IAsyncResult) As Boolean Implements IQuaneVelUIKernel.EndShowPlantNodeMenu
        Return AsyncResultFactory.EndActionBool(asyncResult)
    End Function
#End Region

#Region " IQuaneVelUIKernel: message box "
    ''' <summary>
    ''' The answer starts as ID_MSGRC_DEFAULT and goes into the validation args. A handler that
    ''' cancels can replace it, and in that case the box is never shown and ShowMessageBoxEvent is
    ''' not raised.
    ''' </summary>
    Private Sub ActionShowMessageBox(ByVal state As Object)
        Dim par As ActionParameterResult4(Of IQuaneVelDescriptor, String, String, QuaneVelEnumMessageTypes) = CType(state, ActionParameterResult4(Of IQuaneVelDescriptor, String, String, QuaneVelEnumMessageTypes))
        Dim result As AsyncResult(Of QuaneVelEnumMessageReturn) = CType(par.AsyncResult, AsyncResult(Of QuaneVelEnumMessageReturn))
        Dim ret As QuaneVelEnumMessageReturn = QuaneVelEnumMessageReturn.ID_MSGRC_DEFAULT
        Try
            Dim valid As New QuaneVelEventShowMessageBoxValidArgs(par.InvokeId, par.Result1, par.Result2, par.Result3, par.Result4, ret)
            RaiseEvent ShowMessageBoxValidEvent(Me, valid)
            If valid.Cancel Then
                ' A handler that cancels the box answers it in its place.
                result.SetAsCompleted(valid.MsgReturn, False)
                Exit Sub
            End If
            ' The message type carries the MsgBox style bits (buttons, icon, default button), and
            ' the MsgBox result values are those of QuaneVelEnumMessageReturn.
            Dim owner As IWin32Window = MainForm
            ' The box gets an owner only while the main form exists and is visible; otherwise it
            ' is shown without an owner.
            If MainForm Is Nothing OrElse Not MainForm.Visible Then owner = Nothing
            ret = CType(ShowMsgBox(owner, par.Result2, par.Result3, par.Result4), QuaneVelEnumMessageReturn)
            RaiseEvent ShowMessageBoxEvent(Me, New QuaneVelEventActionShowMessageBoxArgs(par.InvokeId, True, Nothing, par.Result1, par.Result2, par.Result3, par.Result4, ret))
            result.SetAsCompleted(ret, False)
        Catch ex As Exception
            result.SetAsCompleted(ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Splits the type into three hexadecimal digits: buttons, icon and default button. Example:
    ''' typ &amp;H124 gives buttons 4 (YesNo), icon &amp;H20 (Question) and default &amp;H100
    ''' (Button2). A Yes click returns DialogResult.Yes, which is 6. Bits above &amp;HFFF are
    ''' ignored.
    ''' </summary>
    Private Function ShowMsgBox(ByVal owner As IWin32Window, ByVal message As String, ByVal title As String, ByVal typ As QuaneVelEnumMessageTypes) As Integer
        Dim buttons As MessageBoxButtons = CType(typ And &HF, MessageBoxButtons)
        Dim icon As MessageBoxIcon = CType(typ And &HF0, MessageBoxIcon)
        Dim defbutton As MessageBoxDefaultButton = CType(typ And &HF00, MessageBoxDefaultButton)
        Return CInt(MessageBox.Show(owner, message, title, buttons, icon, defbutton))
    End Function

    Public Function BeginShowMessageBox(ByVal invokeid As String, ByVal src As IQuaneVelDescriptor, ByVal message As String, ByVal title As String, ByVal typ As QuaneVelEnumMessageTypes, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult Implements IQuaneVelUIKernel.BeginShowMessageBox
        ' Here the caller's invokeid is used as is; no guid is created.
        Dim par As New ActionParameterResult4(Of IQuaneVelDescriptor, String, String, QuaneVelEnumMessageTypes)(New AsyncResult(Of QuaneVelEnumMessageReturn)(callback, state), invokeid, src, message, title, typ)
        Return AsyncResultFactory.StartAction(par, AddressOf ActionShowMessageBox, Me)
    End Function

    Public Function EndShowMessageBox(ByVal asyncResult As IAsyncResult) As QuaneVelEnumMessageReturn Implements IQuaneVelUIKernel.EndShowMessageBox
        ' Casts directly to the typed result, so passing an IAsyncResult from another Begin method
        ' fails with an InvalidCastException.
        Return CType(asyncResult, AsyncResult(Of QuaneVelEnumMessageReturn)).EndInvoke()
    End Function
#End Region

#Region " IQuaneVelUIKernel: windows "
    ''' <summary>
    ''' The bundle holds, in this order, the source, the user-interface type, the type info, the
    ''' window-loaded callback, the control and the defer flag. A veto completes the result with a
    ''' QuaneVelExceptionValidCancel rather than an empty id.
    ''' </summary>
    Private Sub ActionShowModalWindow(ByVal state As Object)
        Dim par As ActionParameterResult6(Of IQuaneVelDescriptor, QuaneVelEnumUserinterfaceType, String, EventHandler(Of QuaneVelEventWindowArgs), IQuaneVelControl, Boolean) = CType(state, ActionParameterResult6(Of IQuaneVelDescriptor, QuaneVelEnumUserinterfaceType, String, EventHandler(Of QuaneVelEventWindowArgs), IQuaneVelControl, Boolean))
        Dim result As AsyncResult(Of String) = CType(par.AsyncResult, AsyncResult(Of String))
        Dim wndid As String = ""
        Try
            Dim valid As New QuaneVelEventShowWindowValidArgs(par.InvokeId, par.Result1, par.Result2, par.Result3)
            RaiseEvent ShowModalWindowValidEvent(Me, valid)
            If valid.Cancel Then
                result.SetAsCompleted(New QuaneVelExceptionValidCancel(), False)
                Exit Sub
            End If
            ' The about box is taken only when this kernel itself is the source. Any other source
            ' asking for PW_FRM_ABOUT goes down the generic frmUiWindow path.
            If par.Result1 Is Me AndAlso par.Result2 = QuaneVelEnumUserinterfaceType.PW_FRM_ABOUT Then
                ' The about box is the UI kernel's own window.
                Using frm As New frmAbout(Me)
                    wndid = frm.Id
                    ' The about box is registered only for the time of its dialog. The loaded
                    ' callback runs after registration and before ShowDialog blocks, so it can
                    ' already find the window through GetWindow.
                    AddWindow(par.InvokeId, frm)
                    If par.Result4 IsNot Nothing Then par.Result4.Invoke(Me, New QuaneVelEventWindowArgs(par.InvokeId, frm))
                    frm.ShowDialog(MainForm)
                    RemoveWindow(frm)
                End Using
            Else
                ' Each generic modal window gets a fresh guid as its id, which becomes the result
                ' of the call.
                wndid = clsGuid.GetGuid(False)
                Dim nw As New frmUiWindow(wndid, par.InvokeId, False, par.Result1, par.Result2, par.Result3, par.Result4, par.Result5, True, Nothing)
                If nw.InitializePWControl() Then
                    AddWindow(par.InvokeId, nw)
                    ' BeginShow shows the window modally (frmUiWindow.ShowWindow), so the result is
                    ' completed when it is closed.
                    nw.EndShow(nw.BeginShow(par.InvokeId, Nothing, Nothing))
                    RemoveWindow(nw)
                Else
                    nw.Dispose()
                    wndid = ""
                End If
            End If
            ' Success is derived only from a non-empty window id.
            RaiseEvent ShowModalWindowEvent(Me, New QuaneVelEventActionShowWindowArgs(par.InvokeId, wndid <> "", Nothing, par.Result1, par.Result2, par.Result3, wndid))
            result.SetAsCompleted(wndid, False)
        Catch ex As Exception
            result.SetAsCompleted(ex, False)
        End Try
    End Sub

    Public Function BeginShowModalWindow(ByVal invokeid As String, ByVal src As IQuaneVelDescriptor, ByVal uityp As QuaneVelEnumUserinterfaceType, ByVal typinfo As String, ByVal windowloadedcallback As EventHandler(Of QuaneVelEventWindowArgs), ByVal ctrl As IQuaneVelControl, ByVal defershowdialog As Boolean, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult Implements IQuaneVelUIKernel.BeginShowModalWindow
        ' Packs all arguments, in the order ActionShowModalWindow unpacks them, into one bundle
        ' with a typed string result.
        Dim par As New ActionParameterResult6(Of IQuaneVelDescriptor, QuaneVelEnumUserinterfaceType, String, EventHandler(Of QuaneVelEventWindowArgs), IQuaneVelControl, Boolean)(New AsyncResult(Of String)(callback, state), invokeid, src, uityp, typinfo, windowloadedcallback, ctrl, defershowdialog)
        Return AsyncResultFactory.StartAction(par, AddressOf ActionShowModalWindow, Me)
    End Function

    Public Function BeginShowModalWindow(ByVal invokeid As String, ByVal src As IQuaneVelDescriptor, ByVal uityp As QuaneVelEnumUserinterfaceType, ByVal typinfo As String, ByVal windowloadedcallback As EventHandler(Of QuaneVelEventWindowArgs), ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult Implements IQuaneVelUIKernel.BeginShowModalWindow
        ' The short overload passes no control and False for the defer flag.
        Return BeginShowModalWindow(invokeid, src, uityp, typinfo, windowloadedcallback, Nothing, False, callback, state)
    End Function

    Public Function EndShowModalWindow(ByVal asyncResult As IAsyncResult) As String Implements IQuaneVelUIKernel.EndShowModalWindow
        Return AsyncResultFactory.EndActionString(asyncResult)
    End Function

    ''' <summary>
    ''' Creating the window, or reusing an existing one, is left to MainForm.ShowWindow. This method
    ''' only validates, reports and completes the result with the id that comes back. An empty id
    ''' means no window.
    ''' </summary>
    Private Sub ActionShowWindow(ByVal state As Object)
        Dim par As ActionParameterResult4(Of IQuaneVelDescriptor, QuaneVelEnumUserinterfaceType, String, IQuaneVelControl) = CType(state, ActionParameterResult4(Of IQuaneVelDescriptor, QuaneVelEnumUserinterfaceType, String, IQuaneVelControl))
        Dim result As AsyncResult(Of String) = CType(par.AsyncResult, AsyncResult(Of String))
        Try
            Dim valid As New QuaneVelEventShowWindowValidArgs(par.InvokeId, par.Result1, par.Result2, par.Result3)
            RaiseEvent ShowWindowValidEvent(Me, valid)
            If valid.Cancel Then
                result.SetAsCompleted(New QuaneVelExceptionValidCancel(), False)
                Exit Sub
            End If
            ' The main window creates or reuses the window. It completes the result itself when
            ' the window is created; otherwise the id is handed back here.
            Dim inner As New AsyncResult(Of String)(Nothing, Nothing)
            ' When MainForm is Nothing, the resulting exception is caught below and passed on
            ' through the result.
            Dim wndid As String = MainForm.ShowWindow(inner, par.InvokeId, par.Result1, par.Result2, par.Result3, par.Result4)
            RaiseEvent ShowWindowEvent(Me, New QuaneVelEventActionShowWindowArgs(par.InvokeId, wndid <> "", Nothing, par.Result1, par.Result2, par.Result3, wndid))
            result.SetAsCompleted(wndid, False)
        Catch ex As Exception
            result.SetAsCompleted(ex, False)
        End Try
    End Sub

    Public Function BeginShowWindow(ByVal invokeid As String, ByVal src As IQuaneVelDescriptor, ByVal uityp As QuaneVelEnumUserinterfaceType, ByVal typinfo As String, ByVal ctrl As IQuaneVelControl, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult Implements IQuaneVelUIKernel.BeginShowWindow
        Dim par As New ActionParameterResult4(Of IQuaneVelDescriptor, QuaneVelEnumUserinterfaceType, String, IQuaneVelControl)(New AsyncResult(Of String)(callback, state), invokeid, src, uityp, typinfo, ctrl)
        Return AsyncResultFactory.StartAction(par, AddressOf ActionShowWindow, Me)
    End Function

    Public Function BeginShowWindow(ByVal invokeid As String, ByVal src As IQuaneVelDescriptor, ByVal uityp As QuaneVelEnumUserinterfaceType, ByVal typinfo As String, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult Implements IQuaneVelUIKernel.BeginShowWindow
        ' The short overload passes no control.
        Return BeginShowWindow(invokeid, src, uityp, typinfo, Nothing, callback, state)
    End Function

    Public Function EndShowWindow(ByVal asyncResult As IAsyncResult) As String Implements IQuaneVelUIKernel.EndShowWindow
        Return AsyncResultFactory.EndActionString(asyncResult)
    End Function
#End Region

#Region " IQuaneVelUIKernel: progress "
    ''' <summary>
    ''' Creates a clsNonModalProgressWindow object and registers it. Unlike
    ''' ActionShowProgressWindow, no BeginShow is called here, and the id comes from the object's
    ''' own descriptor rather than from a new guid.
    ''' </summary>
    Private Sub ActionShowNonModalProgressWindow(ByVal state As Object)
        Dim par As ActionParameterResult2(Of IQuaneVelDescriptor, String) = CType(state, ActionParameterResult2(Of IQuaneVelDescriptor, String))
        Dim result As AsyncResult(Of String) = CType(par.AsyncResult, AsyncResult(Of String))
        Try
            ' Result1 is the source and Result2 the title, as packed by
            ' BeginShowNonModalProgressWindow.
            Dim valid As New QuaneVelEventShowProgressWindowValidArgs(par.InvokeId, par.Result1, par.Result2)
            RaiseEvent ShowNonModalProgressWindowValidEvent(Me, valid)
            If valid.Cancel Then
                result.SetAsCompleted(New QuaneVelExceptionValidCancel(), False)
                Exit Sub
            End If
            Dim wnd As New clsNonModalProgressWindow(par.Result1, par.Result2)
            AddWindow(par.InvokeId, wnd)
            Dim wndid As String = CType(wnd, IQuaneVelDescriptor).Id
            RaiseEvent ShowNonModalProgressWindowEvent(Me, New QuaneVelEventActionShowProgressWindowArgs(par.InvokeId, True, Nothing, par.Result1, par.Result2, wndid))
            result.SetAsCompleted(wndid, False)
        Catch ex As Exception
            result.SetAsCompleted(ex, False)
        End Try
    End Sub

    Public Function BeginShowNonModalProgressWindow(ByVal invokeid As String, ByVal src As IQuaneVelDescriptor, ByVal title As String, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult Implements IQuaneVelUIKernel.BeginShowNonModalProgressWindow
        Dim par As New ActionParameterResult2(Of IQuaneVelDescriptor, String)(New AsyncResult(Of String)(callback, state), invokeid, src, title)
        Return AsyncResultFactory.StartAction(par, AddressOf ActionShowNonModalProgressWindow, Me)
    End Function

    Public Function EndShowNonModalProgressWindow(ByVal asyncResult As IAsyncResult) As String Implements IQuaneVelUIKernel.EndShowNonModalProgressWindow
        Return AsyncResultFactory.EndActionString(asyncResult)
    End Function

    ''' <summary>
    ''' The bundle holds the source, the title and the window-loaded callback. frmProgress receives
    ''' them in the reverse order, after the new id and the invoke id.
    ''' </summary>
    Private Sub ActionShowProgressWindow(ByVal state As Object)
        Dim par As ActionParameterResult3(Of IQuaneVelDescriptor, String, EventHandler(Of QuaneVelEventWindowArgs)) = CType(state, ActionParameterResult3(Of IQuaneVelDescriptor, String, EventHandler(Of QuaneVelEventWindowArgs)))
        Dim result As AsyncResult(Of String) = CType(par.AsyncResult, AsyncResult(Of String))
        Try
            Dim valid As New QuaneVelEventShowProgressWindowValidArgs(par.InvokeId, par.Result1, par.Result2)
            RaiseEvent ShowProgressWindowValidEvent(Me, valid)
            If valid.Cancel Then
                result.SetAsCompleted(New QuaneVelExceptionValidCancel(), False)
                Exit Sub
            End If
            Dim wndid As String = clsGuid.GetGuid(False)
            Dim frm As New frmProgress(wndid, par.InvokeId, par.Result3, par.Result2, par.Result1)
            AddWindow(par.InvokeId, frm)
            ' The IAsyncResult of BeginShow is not ended here, so the id is returned without
            ' waiting for the window's own result.
            frm.BeginShow(par.InvokeId, Nothing, Nothing)
            RaiseEvent ShowProgressWindowEvent(Me, New QuaneVelEventActionShowProgressWindowArgs(par.InvokeId, True, Nothing, par.Result1, par.Result2, wndid))
            result.SetAsCompleted(wndid, False)
        Catch ex As Exception
            result.SetAsCompleted(ex, False)
        End Try
    End Sub

    Public Function BeginShowProgressWindow(ByVal invokeid As String, ByVal src As IQuaneVelDescriptor, ByVal title As String, ByVal windowloadedcallback As EventHandler(Of QuaneVelEventWindowArgs), ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult Implements IQuaneVelUIKernel.BeginShowProgressWindow
        Dim par As New ActionParameterResult3(Of IQuaneVelDescriptor, String, EventHandler(Of QuaneVelEventWindowArgs))(New AsyncResult(Of String)(callback, state), invokeid, src, title, windowloadedcallback)
        Return AsyncResultFactory.StartAction(par, AddressOf ActionShowProgressWindow, Me)
    End Function

    Public Function EndShowProgressWindow(ByVal asyncResult As IAsyncResult) As String Implements IQuaneVelUIKernel.EndShowProgressWindow
        Return AsyncResultFactory.EndActionString(asyncResult)
    End Function
#End Region

#Region " IQuaneVelUIKernel: asynchronous action "
    ''' <summary>
    ''' Result1 is the title and Result2 the action providers. The Using block disposes the form
    ''' once StartAction returns, and the same ok value goes to both the event and the result.
    ''' </summary>
    Private Sub ActionStartAsyncAction(ByVal state As Object)
        Dim par As ActionParameterResult2(Of String, ReadOnlyCollection(Of IQuaneVelAsyncActionProvider)) = CType(state, ActionParameterResult2(Of String, ReadOnlyCollection(Of IQuaneVelAsyncActionProvider)))
        Dim result As AsyncResult(Of Boolean) = CType(par.AsyncResult, AsyncResult(Of Boolean))
        Try
            Dim ok As Boolean
            Using frm As New frmAsyncAction(par.Result1, par.Result2)
                ok = frm.StartAction(par.InvokeId)
            End Using
            RaiseEvent StartAsyncActionEvent(Me, New QuaneVelEventActionStartAsyncActionArgs(par.InvokeId, ok, Nothing, par.Result1, par.Result2))
            result.SetAsCompleted(ok, False)
        Catch ex As Exception
            result.SetAsCompleted(ex, False)
        End Try
    End Sub

    Public Function BeginStartAsyncAction(ByVal invokeid As String, ByVal title As String, ByVal actioncol As ReadOnlyCollection(Of IQuaneVelAsyncActionProvider), ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult Implements IQuaneVelUIKernel.BeginStartAsyncAction
        Dim par As New ActionParameterResult2(Of String, ReadOnlyCollection(Of IQuaneVelAsyncActionProvider))(New AsyncResult(Of Boolean)(callback, state), invokeid, title, actioncol)
        Return AsyncResultFactory.StartAction(par, AddressOf ActionStartAsyncAction, Me)
    End Function

    Public Function EndStartAsyncAction(ByVal asyncResult As IAsyncResult) As Boolean Implements IQuaneVelUIKernel.EndStartAsyncAction
        Return AsyncResultFactory.EndActionBool(asyncResult)
    End Function
#End Region

#Region " IQuaneVelProgramParameter "
    Public ReadOnly Property Parameter() As String Implements IQuaneVelProgramParameter.Parameter
        Get
            ' Read anew on each access, so it always reflects the current in-memory values,
            ' including ones not yet saved.
            Return GetParameterXml()
        End Get
    End Property

    ''' <summary>
    ''' Takes the values of an xml stream of the form that Parameter gives; each element sets the
    ''' parameter whose element name it carries.
    ''' </summary>
    Private Sub ActionSetParameter(ByVal state As Object)
        ' Malformed XML makes LoadXml throw, and the exception is stored in the result; no
        ' parameter has been changed at that point. The XML is read only for ProgramParameterList;
        ' toolbar parameters are not set from it.
        Dim par As ActionParameterResult1(Of String) = CType(state, ActionParameterResult1(Of String))
        Dim result As AsyncResult(Of Boolean) = CType(par.AsyncResult, AsyncResult(Of Boolean))
        Try
            Dim doc As New System.Xml.XmlDocument
            doc.LoadXml(par.Result1)
            For Each p As clsProgramParameter In ProgramParameterList.Values
                ' For element name E and attribute name A, the query is //E/@A, which matches the
                ' first such attribute anywhere in the document. Parameters without a match keep
                ' their current value.
                Dim node As System.Xml.XmlNode = doc.SelectSingleNode("//" & p.XmlElementName & "/@" & p.XmlAttributeName)
                If node IsNot Nothing Then p.ValueFromString = node.Value
            Next
            ' The values set above are only tentative. The result is False when a handler vetoes
            ' them, and in that case ValidateProgamParameterUpdate has already restored every
            ' parameter.
            result.SetAsCompleted(ValidateProgamParameterUpdate(), False)
        Catch ex As Exception
            result.SetAsCompleted(ex, False)
        End Try
    End Sub

    Public Function BeginSetParameter(ByVal invokeid As String, ByVal xmlstream As String, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult Implements IQuaneVelProgramParameter.BeginSetParameter
        Dim par As New ActionParameterResult1(Of String)(New AsyncResult(Of Boolean)(callback, state), invokeid, xmlstream)
        Return AsyncResultFactory.StartAction(par, AddressOf ActionSetParameter, Me)
    End Function

    Public Function EndSetParameter(ByVal asyncResult As IAsyncResult) As Boolean Implements IQuaneVelProgramParameter.EndSetParameter
        Return AsyncResultFactory.EndActionBool(asyncResult)
    End Function
#End Region

#Region " IQuaneVelUIKernelAction "
    ''' <summary>
    ''' Opens the user interface of a project node and returns the id of its window.
    ''' </summary>
    Public Function DoProjectNodeAction(ByVal invokeid As String, ByVal projectnode As IQuaneVelProjectNode, ByVal uityp As QuaneVelEnumUserinterfaceType, ByVal typinfo As String) As String Implements IQuaneVelUIKernelAction.DoProjectNodeAction
        ' A synchronous wrapper: it ends the action right after beginning it, so the caller blocks
        ' until the window id is known.
        Return EndDoProjectNodeAction(BeginDoProjectNodeAction(invokeid, projectnode, uityp, typinfo, True, Nothing, Nothing))
    End Function

    Private Sub ActionDoProjectNodeAction(ByVal state As Object)
        Dim par As ActionParameterResult3(Of IQuaneVelProjectNode, QuaneVelEnumUserinterfaceType, String) = CType(state, ActionParameterResult3(Of IQuaneVelProjectNode, QuaneVelEnumUserinterfaceType, String))
        Dim result As AsyncResult(Of String) = CType(par.AsyncResult, AsyncResult(Of String))
        Try
            Dim inner As New AsyncResult(Of String)(Nothing, Nothing)
            ' The project node takes the place of the source, with no control. MainForm.ShowWindow
            ' decides whether a window is created or reused.
            Dim wndid As String = MainForm.ShowWindow(inner, par.InvokeId, par.Result1, par.Result2, par.Result3, Nothing)
            ' The event carries only the invoke id and whether a window id came back, not the id
            ' itself.
            RaiseEvent DoProjectNodeActionEvent(Me, New QuaneVelEventActionBaseArgs(par.InvokeId, wndid <> "", Nothing))
            result.SetAsCompleted(wndid, False)
        Catch ex As Exception
            result.SetAsCompleted(ex, False)
        End Try
    End Sub

    Public Function BeginDoProjectNodeAction(ByVal invokeid As String, ByVal projectnode As IQuaneVelProjectNode, ByVal uityp As QuaneVelEnumUserinterfaceType, ByVal typinfo As String, ByVal verbose As Boolean, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult Implements IQuaneVelUIKernelAction.BeginDoProjectNodeAction
        ' Only the node, the user-interface type and the type info go into the bundle; the verbose
        ' argument does not.
        Dim par As New ActionParameterResult3(Of IQuaneVelProjectNode, QuaneVelEnumUserinterfaceType, String)(New AsyncResult(Of String)(callback, state), invokeid, projectnode, uityp, typinfo)
        Return AsyncResultFactory.StartAction(par, AddressOf ActionDoProjectNodeAction, Me)
    End Function

    Public Function EndDoProjectNodeAction(ByVal asyncResult As IAsyncResult) As String Implements IQuaneVelUIKernelAction.EndDoProjectNodeAction
        Return AsyncResultFactory.EndActionString(asyncResult)
    End Function

    ''' <summary>
    ''' Replaces a project node by a node of the catalogue entry that the user picks.
    ''' </summary>
    Private Sub ActionExchangeProjectNode(ByVal state As Object)
        ' A node without parents gives Nothing as the parent for the selection. When there are
        ' several parents, only the first one is used.
        Dim par As ActionParameterResult1(Of IQuaneVelProjectNode) = CType(state, ActionParameterResult1(Of IQuaneVelProjectNode))
        Dim result As AsyncResult(Of IQuaneVelProjectNode) = CType(par.AsyncResult, AsyncResult(Of IQuaneVelProjectNode))
        Try
            Dim oldnode As IQuaneVelProjectNode = par.Result1
            Dim newnode As IQuaneVelProjectNode = Nothing
            Dim parent As IQuaneVelProjectNode = Nothing
            If oldnode.Parents IsNot Nothing AndAlso oldnode.Parents.Count > 0 Then parent = oldnode.Parents(0)
            Dim catnode As IQuaneVelCatalogueNode = modUseCase.SelectDevice(parent)
            ' When the user picks nothing, nothing is exchanged; the event reports failure and the
            ' result is Nothing rather than an exception.
            If catnode IsNot Nothing Then
                Dim ar As IAsyncResult = SOLRIREL.Project.BeginExchangeProjectNode(par.InvokeId, oldnode.Id, catnode.Id, Nothing, Nothing)
                ' A Nothing from the business kernel's Begin call, or an empty id from its End
                ' call, leaves newnode at Nothing, so these cases also end as "no exchange".
                If ar IsNot Nothing Then
                    Dim id As String = SOLRIREL.Project.EndExchangeProjectNode(ar)
                    If id <> "" Then newnode = SOLRIREL.Project.GetProjectNode(id)
                End If
            End If
            ' Success is derived from whether a new node could be looked up by the returned id.
            RaiseEvent ExchangeProjectNodeEvent(Me, New QuaneVelEventActionProjectNodeArgs(par.InvokeId, newnode IsNot Nothing, Nothing, newnode))
            result.SetAsCompleted(newnode, False)
        Catch ex As Exception
            result.SetAsCompleted(ex, False)
        End Try
    End Sub

    Public Function BeginExchangeProjectNode(ByVal invokeid As String, ByVal prjnod As IQuaneVelProjectNode, ByVal callback As AsyncCallback, ByVal state As Object) As IAsyncResult Implements IQuaneVelUIKernelAction.BeginExchangeProjectNode
        Dim par As New ActionParameterResult1(Of IQuaneVelProjectNode)(New AsyncResult(Of IQuaneVelProjectNode)(callback, state), invokeid, prjnod)
        Return AsyncResultFactory.StartAction(par, AddressOf ActionExchangeProjectNode, Me)
    End Function

    Public Function EndExchangeProjectNode(ByVal asyncResult As IAsyncResult) As IQuaneVelProjectNode Implements IQuaneVelUIKernelAction.EndExchangeProjectNode
        Return AsyncResultFactory.EndAction(Of IQuaneVelProjectNode)(asyncResult)
    End Function

    ''' <summary>
    ''' Closes the current project (saving it as the mode says) and starts a new one.
    ''' </summary>
    Public Function NewProject(ByVal invokeid As String, ByVal name As String, ByVal mode As QuaneVelEnumSaveMode) As Boolean Implements IQuaneVelUIKernelAction.NewProject
        ' Nothing from the business kernel means the action was not started and is reported as
        ' False.
        Dim ar As IAsyncResult = SOLRIRELAction.BeginNewProject(invokeid, name, mode, Nothing, Nothing)
        If ar Is Nothing Then Return False
        Try
            Return SOLRIRELAction.EndNewProject(ar)
        Catch ex As QuaneVelExceptionValidCancel
            Return False
        Catch ex As QuaneVelExceptionUserCancel
            Return False
        End Try
    End Function

    Public Function ProjectAddCatalogueNode(ByVal invokeid As String, ByVal parent As IQuaneVelProjectNode, ByVal cataloguenode As IQuaneVelCatalogueNode) As String Implements IQuaneVelUIKernelAction.ProjectAddCatalogueNode
        ' A Nothing parent is passed on as an empty parent id; cataloguenode must be set, because
        ' its Id is read. The return value is the id from the business kernel, or "" when the call
        ' could not be started.
        Dim parentid As String = ""
        If parent IsNot Nothing Then parentid = parent.Id
        Dim ar As IAsyncResult = SOLRIREL.Project.BeginAddProjectNodeFromCatalogue(invokeid, parentid, cataloguenode.Id, Nothing, Nothing)
        If ar Is Nothing Then Return ""
        Return SOLRIREL.Project.EndAddProjectNodeFromCatalogue(ar)
    End Function

    Public Function ProjectAddClipboardNode(ByVal invokeid As String, ByVal parent As IQuaneVelProjectNode, ByVal clipboardnode As IQuaneVelClipboardNode) As String Implements IQuaneVelUIKernelAction.ProjectAddClipboardNode
        ' Same scheme as ProjectAddCatalogueNode: a Nothing parent becomes an empty id, and
        ' clipboardnode must be set.
        Dim parentid As String = ""
        If parent IsNot Nothing Then parentid = parent.Id
        Dim ar As IAsyncResult = SOLRIREL.Project.BeginAddProjectNodeFromClipboard(invokeid, parentid, clipboardnode.Id, Nothing, Nothing)
        If ar Is Nothing Then Return ""
        Return SOLRIREL.Project.EndAddProjectNodeFromClipboard(ar)
    End Function

    Public Function ClipboardAddProjectNode(ByVal invokeid As String, ByVal projectnode As IQuaneVelProjectNode) As String Implements IQuaneVelUIKernelAction.ClipboardAddProjectNode
        ' Unlike the project methods above, this one passes the node object itself to the
        ' clipboard rather than its id. The result is "" when the call could not be started.
        Dim ar As IAsyncResult = SOLRIREL.Clipboard.BeginAddProjectNode(invokeid, projectnode, Nothing, Nothing)
        If ar Is Nothing Then Return ""
        Return SOLRIREL.Clipboard.EndAddProjectNode(ar)
    End Function
#End Region

End Class
End Namespace
