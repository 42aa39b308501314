Imports JALREFEN
Imports JALREFEN.Interfaces
Imports JALREFEN.EventArgs
Imports PWUtil5

Namespace QuaneVel
''' <summary>
''' Hosts one inner IQuaneVelControl, filled to its client area, and exposes it as a window. Show,
''' caption and unload are handled asynchronously through PWUtil5 async results.
''' </summary>
Public Class ctrlEmbeddeControlContainer
    Implements JALREFEN.Interfaces.IQuaneVelWindow1
    Implements JALREFEN.Interfaces.IQuaneVelInfomation
    Implements JALREFEN.Interfaces.IQuaneVelDescriptor

    Private m_UnloadControlWindow As frmUnloadControl = Nothing

    Private m_Source As JALREFEN.Interfaces.IQuaneVelDescriptor
    Private m_UiTyp As JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType
    Private m_UiTypInfo As String
    Private m_PWCtrl As JALREFEN.Interfaces.IQuaneVelControl
    Private m_Id As String
    Private m_Text As String

    ''' <summary>
    ''' Guards m_UnloadControlWindow, m_Result and m_CancelUnload, which the unload action, its
    ''' callback and CancelUnload all touch.
    ''' </summary>
    Private m_LockObject As New Object
    ''' <summary>
    ''' The running unload's result, or Nothing when no unload is running.
    ''' </summary>
    Private m_Result As System.IAsyncResult = Nothing
    Private m_CancelUnload As Boolean = False


    Public Sub New(ByVal source As JALREFEN.Interfaces.IQuaneVelDescriptor, ByVal uityp As JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType, ByVal uitypinfo As String)
        MyBase.New() 'This call is required by the Windows Form Designer.

        InitializeComponent()

        m_Source = source
        m_UiTyp = uityp
        m_UiTypInfo = uitypinfo

        ' The font is built in points from the system menu font, so the container follows the
        ' user's menu font setting.
        Font = New Font( _
            SystemInformation.MenuFont.FontFamily, SystemInformation.MenuFont.SizeInPoints, _
        FontStyle.Regular, GraphicsUnit.Point)
    End Sub

    ''' <summary>
    ''' Completion callback of the inner control's unload. It first closes and disposes the
    ''' confirmation dialog if it is still open. Only when EndUnload returns True is the control
    ''' removed, disposed and released. An exception from EndUnload is dropped and the control stays
    ''' in place.
    ''' </summary>
    Private Sub QuaneVelControlEvents_OnUnload(ByVal result As System.IAsyncResult)
        Try
            PWDebug.TraceIn()

            ' ActionUnload disposes the same dialog under this lock, so only one side disposes it
            ' and sets the field to Nothing.
            SyncLock m_LockObject
                If (m_UnloadControlWindow IsNot Nothing) Then
                    m_UnloadControlWindow.UnloadForm()
                    m_UnloadControlWindow.Dispose()
                    m_UnloadControlWindow = Nothing
                End If
            End SyncLock

            ' m_PWCtrl may already be Nothing if ActionUnload released it first.
            If (Not m_PWCtrl Is Nothing) Then
                Try
                    If (m_PWCtrl.EndUnload(result)) Then
                        Me.Controls.Remove(m_PWCtrl)
                        If (TypeOf m_PWCtrl Is System.IDisposable) Then
                            CType(m_PWCtrl, System.IDisposable).Dispose()
                        End If
                        m_PWCtrl = Nothing

                    End If
                Catch
                End Try
            End If
            PWDebug.TraceOut(Nothing)

        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

#Region "IQuaneVelDescriptor Interface"
    ''' <summary>
    ''' ID of object
    ''' </summary>
    Public Overridable ReadOnly Property Id() As String Implements JALREFEN.Interfaces.IQuaneVelDescriptor.Id
        Get
            ' In Visual Basic, Nothing compares equal to "", so an unset Id is generated on first
            ' read and then stays fixed for the lifetime of the object.
            If (m_Id = "") Then
                m_Id = PWUtil5.clsGuid.GetGuid(False)
            End If
            Return m_Id
        End Get
    End Property

    ''' <summary>
    ''' Enumeration describing the type of the object
    ''' </summary>
    Public Overridable ReadOnly Property ObjectTyp() As JALREFEN.Enumerations.QuaneVelEnumObjectTyp Implements JALREFEN.Interfaces.IQuaneVelDescriptor.ObjectTyp
        Get
            Return JALREFEN.Enumerations.QuaneVelEnumObjectTyp.ID_OTHERS
        End Get
    End Property

    ''' <summary>
    ''' Text containing the Version of the object
    ''' </summary>
    Public Overridable ReadOnly Property Version() As String Implements JALREFEN.Interfaces.IQuaneVelDescriptor.Version
        Get
            ' GetExecutingAssembly reports the version of the assembly that contains this class.
            Return System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString()
        End Get
    End Property

    ''' <summary>
    ''' Text containing the company name
    ''' </summary>
    Public Overridable ReadOnly Property Company() As String Implements JALREFEN.Interfaces.IQuaneVelInfomation.Company
        Get
            Return "QuaneVel Consrtium e.V."
        End Get
    End Property

    ''' <summary>
    ''' Icon of the company
    ''' </summary>
    Public Overridable ReadOnly Property CompanyIcon() As System.Drawing.Icon Implements JALREFEN.Interfaces.IQuaneVelInfomation.CompanyIcon
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Short description of object
    ''' </summary>
    Public Overridable ReadOnly Property Description() As String Implements JALREFEN.Interfaces.IQuaneVelInfomation.Description
        Get
            Return "QuaneVel General object"
        End Get
    End Property

    ''' <summary>
    ''' Icon describing the object
    ''' </summary>
    Public Overridable ReadOnly Property Icon() As System.Drawing.Icon Implements JALREFEN.Interfaces.IQuaneVelInfomation.Icon
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Name of object
    ''' </summary>
    Public Overridable ReadOnly Property Name() As String Implements JALREFEN.Interfaces.IQuaneVelInfomation.Name
        Get
            Return "PW Object"
        End Get
    End Property
#End Region

#Region "IQuaneVelWindow1"
    ''' <summary>
    ''' string value to change name or description of the object
    ''' </summary>
    Public ReadOnly Property Caption() As String Implements IQuaneVelWindow1.Caption
        Get
            Return m_Text
        End Get
    End Property

    ''' <summary>
    ''' handle to detect the change of the property Caption
    ''' </summary>
    Public Event SetCaptionEvent As System.EventHandler(Of QuaneVelEventActionBaseArgs) Implements IQuaneVelWindow1.SetCaptionEvent

    Private Sub ActionSetCaption(ByVal state As Object)
        Try
            PWDebug.TraceIn()

            Dim result As Boolean = False
            ' state must be the ActionParameterResult1(Of String) built by BeginSetCaption. The
            ' casts are not checked.
            Dim readparameter As ActionParameterResult1(Of String) = TryCast(state, ActionParameterResult1(Of String))
            Dim asyncresult As PWUtil5.AsyncResult(Of Boolean) = TryCast(readparameter.AsyncResult, PWUtil5.AsyncResult(Of Boolean))
            Dim exception As Exception = Nothing

            Try
                m_Text = readparameter.Result1
                result = True
                ' m_Text is set before the event, so handlers reading Caption see the new text. An
                ' exception from a handler completes the result with that exception, but the text
                ' stays changed.
                RaiseEvent SetCaptionEvent(Me, New QuaneVelEventActionBaseArgs(readparameter.InvokeId, result, Nothing))
            Catch ex As Exception
                exception = ex
            End Try
            If exception Is Nothing Then
                asyncresult.SetAsCompleted(result, False)
            Else
                asyncresult.SetAsCompleted(exception, False)
            End If

            PWDebug.TraceOut(Nothing)
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' To call the property "Caption" in async way of programming
    ''' </summary>
    ''' <param name="invokeid">used to transfer additional information to async result</param>
    ''' <param name="callback">call back method when completed</param>
    ''' <param name="state">additional information to manage the call back method</param>
    ''' <returns>Information for return method</returns>
    Public Function BeginSetCaption(ByVal invokeid As String, ByVal caption As String, ByVal callback As System.AsyncCallback, ByVal state As Object) As System.IAsyncResult Implements IQuaneVelWindow.BeginSetCaption
        Return PWUtil5.AsyncResultFactory.StartAction(New PWUtil5.ActionParameterResult1(Of String)(New PWUtil5.AsyncResult(Of Boolean)(callback, state), invokeid, caption), New System.Threading.WaitCallback(AddressOf ActionSetCaption), PWPO.GUIThreadInvoker)
    End Function


    ''' <summary>
    ''' To get the result of the function "BeginSetCaption"
    ''' </summary>
    ''' <param name="asyncResult">information of BeginSetCaption function</param>
    ''' <returns>boolean value if set of text was succesfully</returns>
    Public Function EndSetCaption(ByVal asyncResult As System.IAsyncResult) As Boolean Implements IQuaneVelWindow.EndSetCaption

        Return PWUtil5.AsyncResultFactory.EndActionBool(asyncResult)
    End Function

    ''' <summary>
    ''' Show progress in status bar of project
    ''' </summary>
    ''' <param name="progress">float value from 0 to 1 containing the % of the progress</param>
    ''' <param name="statetext">string value containing the information of the progress</param>
    ''' <param name="callback">function called while asynchron procession is completed</param>
    ''' <param name="state">additional information to manage the call back method</param>
    ''' <returns>Information for return method</returns>
    Public Function BeginProgress(ByVal progress As Single, ByVal statetext As String, ByVal callback As System.AsyncCallback, ByVal state As Object) As System.IAsyncResult Implements IQuaneVelWindow.BeginProgress
        ' Returns Nothing, so callers must not pass the result to EndProgress expecting
        ' completion.
        Return Nothing
    End Function

    ''' <summary>
    ''' To get the result of the function "BeginProgress"
    ''' </summary>
    ''' <param name="asyncResult">information of BeginProgress function</param>
    Public Sub EndProgress(ByVal asyncResult As System.IAsyncResult) Implements IQuaneVelWindow.EndProgress

    End Sub

    ''' <summary>
    ''' Cancellation token for cancel the actual progress
    ''' </summary>
    Public ReadOnly Property ProgressCancellationToken() As System.Threading.CancellationToken Implements IQuaneVelWindow1.ProgressCancellationToken
        Get
            Return System.Threading.CancellationToken.None
        End Get
    End Property


    ''' <summary>
    ''' handle to detect if the window was loaded
    ''' </summary>
    Public Event LoadedEvent As System.EventHandler(Of QuaneVelEventBaseArgs) Implements IQuaneVelWindow1.LoadedEvent


    ''' <summary>
    ''' handle to detect if the window is showing
    ''' </summary>
    Public Event ShowEvent As System.EventHandler(Of QuaneVelEventActionBaseArgs) Implements IQuaneVelWindow1.ShowEvent

    Private Sub ActionShow(ByVal state As Object)
        Try
            PWDebug.TraceIn()

            Dim result As Boolean = False
            Dim exception As Exception = Nothing
            Dim readparameter As ActionParameter = TryCast(state, ActionParameter)
            Dim asyncresult As PWUtil5.AsyncResult(Of Boolean) = TryCast(readparameter.AsyncResult, PWUtil5.AsyncResult(Of Boolean))

            Try
                If (TypeOf m_PWCtrl Is JALREFEN.Interfaces.IQuaneVelControl1) Then
                    ' The inner control's BeginShow is not awaited. Show reports True even when
                    ' the control does not implement IQuaneVelControl1.
                    CType(m_PWCtrl, JALREFEN.Interfaces.IQuaneVelControl1).BeginShow(Nothing, Nothing)
                End If

                Me.Refresh()
                result = True
            Catch ex As Exception
                exception = ex
            End Try
            ' Raised before the async result is completed, whether or not showing succeeded.
            RaiseEvent ShowEvent(Me, New QuaneVelEventActionBaseArgs(readparameter.InvokeId, result, exception))

            If exception Is Nothing Then
                asyncresult.SetAsCompleted(result, False)
            Else
                asyncresult.SetAsCompleted(exception, False)
            End If

            PWDebug.TraceOut(Nothing)
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try

    End Sub

    ''' <summary>
    ''' To call the property "Show" in async way of programming
    ''' </summary>
    ''' <param name="invokeid">used to transfer additional information to async result</param>
    ''' <param name="callback">call back method when completed</param>
    ''' <param name="state">additional information to manage the call back method</param>
    ''' <returns>Information for return method</returns>
    Public Function BeginShow(ByVal invokeid As String, ByVal callback As System.AsyncCallback, ByVal state As Object) As System.IAsyncResult Implements IQuaneVelWindow.BeginShow
        Return PWUtil5.AsyncResultFactory.StartAction(New PWUtil5.ActionParameter(New PWUtil5.AsyncResult(Of Boolean)(callback, state), invokeid), New System.Threading.WaitCallback(AddressOf ActionShow), PWPO.GUIThreadInvoker)
    End Function

    ''' <summary>
    ''' To get the result of the function "BeginShow"
    ''' </summary>
    ''' <param name="asyncResult">information of BeginShow function</param>
    ''' <returns>boolean value if show of the window was successfull</returns>
    Public Function EndShow(ByVal asyncResult As System.IAsyncResult) As Boolean Implements IQuaneVelWindow.EndShow
        Return PWUtil5.AsyncResultFactory.EndActionBool(asyncResult)
    End Function

    ''' <summary>
    ''' Source of the window (can also be a reference or an item of the project-structure)
    ''' </summary>
    Public Overridable ReadOnly Property Source() As JALREFEN.Interfaces.IQuaneVelDescriptor Implements JALREFEN.Interfaces.IQuaneVelWindow1.Source
        Get
            Return m_Source
        End Get
    End Property


    ''' <summary>
    ''' User interface type of the window
    ''' </summary>
    Public ReadOnly Property UiTyp() As JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType Implements JALREFEN.Interfaces.IQuaneVelWindow1.UiTyp
        Get
            Return m_UiTyp
        End Get
    End Property

    ''' <summary>
    ''' Window type of the window
    ''' </summary>
    Public ReadOnly Property WindowTyp() As JALREFEN.Enumerations.QuaneVelEnumWindowTyp Implements JALREFEN.Interfaces.IQuaneVelWindow1.WindowTyp
        Get
            ' Returns the enum value 0.
            Return 0
        End Get
    End Property

    Private ReadOnly Property UiTypInfo() As String Implements JALREFEN.Interfaces.IQuaneVelWindow.UiTypInfo
        Get
            Return m_UiTypInfo
        End Get
    End Property

    ''' <summary>
    ''' handle to detect when the unload will be started
    ''' </summary>
    Public Event UnloadEvent As System.EventHandler(Of QuaneVelEventActionBaseArgs) Implements IQuaneVelWindow1.UnloadEvent

    ''' <summary>
    ''' handle to detect if the unload will be ended and allow to cancel it
    ''' </summary>
    Public Event UnloadValidEvent As System.EventHandler(Of QuaneVelEventCancelBaseArgs) Implements IQuaneVelWindow1.UnloadValidEvent

    Private Sub ActionUnload(ByVal state As Object)
        Try
            PWDebug.TraceIn()

            Dim exception As Exception = Nothing
            Dim result As Boolean = False
            Dim readparameter As ActionParameterResult1(Of Boolean) = TryCast(state, ActionParameterResult1(Of Boolean))
            Dim asyncresult As PWUtil5.AsyncResult(Of Boolean) = TryCast(readparameter.AsyncResult, PWUtil5.AsyncResult(Of Boolean))
            Dim verbose As Boolean = readparameter.Result1

            Try
                ' An already disposed container counts as unloaded. UnloadValidEvent is not
                ' raised, and the window is not removed from PWPO.
                If Not Me.IsDisposed Then
                    Dim args As New QuaneVelEventCancelBaseArgs(readparameter.InvokeId)
                    RaiseEvent UnloadValidEvent(Me, args)
                    ' A single handler setting Cancel stops the unload. UnloadEvent is still
                    ' raised with False.
                    result = Not args.Cancel
                    If result Then
                        If (m_PWCtrl IsNot Nothing) Then
                            ' The confirmation dialog is shown only when verbose is set and the
                            ' source is a project node. Its Boolean result decides whether
                            ' unloading continues.
                            If (verbose AndAlso TypeOf m_Source Is IQuaneVelProjectNode) Then
                                'wir bauen den dialog
                                m_UnloadControlWindow = New frmUnloadControl
                                result = m_UnloadControlWindow.ShowDialog(m_PWCtrl, Me.Text)
                                ' Taken under the lock because QuaneVelControlEvents_OnUnload may
                                ' dispose the dialog at the same time.
                                SyncLock m_LockObject
                                    If (m_UnloadControlWindow IsNot Nothing) Then
                                        m_UnloadControlWindow.Dispose()
                                        m_UnloadControlWindow = Nothing
                                    End If
                                End SyncLock

                                'und ggf bekommen wir jetzt einen normalen unload
                                If (result AndAlso (m_PWCtrl IsNot Nothing)) Then
                                    Me.Controls.Remove(m_PWCtrl)
                                    If (TypeOf m_PWCtrl Is System.IDisposable) Then
                                        CType(m_PWCtrl, System.IDisposable).Dispose()
                                    End If
                                    m_PWCtrl = Nothing
                                End If
                            Else
                                If (m_PWCtrl IsNot Nothing) Then
                                    'we have to synchronise, otherwise we securely do not report the end
                                    Dim fres As System.IAsyncResult = m_PWCtrl.BeginUnload(AddressOf QuaneVelControlEvents_OnUnload, Nothing)
                                    If (fres IsNot Nothing) Then
                                        ' Keeps the message pump running with DoEvents while the
                                        ' inner control unloads. The loop ends when fres completes
                                        ' or when CancelUnload sets m_CancelUnload. If BeginUnload
                                        ' returns Nothing, result keeps its True value and the
                                        ' window is removed without waiting.
                                        Do While (True)
                                            If (fres.IsCompleted) Then
                                                If (m_PWCtrl IsNot Nothing) Then
                                                    result = m_PWCtrl.EndUnload(fres)
                                                End If
                                                Exit Do
                                            ElseIf m_CancelUnload Then
                                                result = False
                                                Exit Do
                                            Else
                                                Application.DoEvents()
                                            End If
                                        Loop
                                    End If
                                End If
                            End If
                        End If

                        ' The window is removed from PWPO only on success, which includes the case
                        ' where no inner control was loaded.
                        If result Then
                            PWPO.RemoveWindow(Me)
                        End If
                    End If
                Else
                    result = True
                End If
            Catch ex As Exception
                exception = ex
            End Try
            ' Raised on every path, before the async result is completed, so handlers run before
            ' the caller's callback.
            Try
                RaiseEvent UnloadEvent(Me, New QuaneVelEventActionBaseArgs(readparameter.InvokeId, result, exception))
            Catch ex As Exception
                PWDebug.ShowException(ex)
            End Try

            If exception Is Nothing Then
                asyncresult.SetAsCompleted(result, False)
            Else
                asyncresult.SetAsCompleted(exception, False)
            End If

            ' Clearing m_Result lets the next BeginUnload start, and it makes CancelUnload return
            ' False for this finished unload.
            SyncLock m_LockObject
                m_Result = Nothing
            End SyncLock

            PWDebug.TraceOut(Nothing)
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

    Private Sub ActionUnloadFailed(ByVal state As Object)
        Try
            PWDebug.TraceIn()

            ' Always completes the rejected caller's result with FunctionAlreadyRunning and raises
            ' UnloadEvent with False.
            Dim exception As Exception = New JALREFEN.Exceptions.QuaneVelExceptionFunctionAlreadyRunning()
            Dim result As Boolean = False
            Dim readparameter As ActionParameter = TryCast(state, ActionParameter)
            Dim asyncresult As PWUtil5.AsyncResult(Of Boolean) = TryCast(readparameter.AsyncResult, PWUtil5.AsyncResult(Of Boolean))

            Try
                RaiseEvent UnloadEvent(Me, New QuaneVelEventActionBaseArgs(readparameter.InvokeId, result, exception))
            Catch ex As Exception
                PWDebug.ShowException(ex)
            End Try

            If exception Is Nothing Then
                asyncresult.SetAsCompleted(result, False)
            Else
                asyncresult.SetAsCompleted(exception, False)
            End If

            PWDebug.TraceOut(Nothing)
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Begin unload of the window
    ''' </summary>
    ''' <param name="invokeid">used to transfer additional information to async result</param>
    ''' <param name="callback">callback method that will be called if action complete</param>
    ''' <param name="state">additional information to manage the callback function</param>
    ''' <returns>Additional information for callback function, to manage action</returns>
    Public Function BeginUnload(ByVal invokeid As String, ByVal callback As System.AsyncCallback, ByVal state As Object) As System.IAsyncResult Implements JALREFEN.Interfaces.IQuaneVelWindow1.BeginUnload
        ' This overload always uses verbose True, which allows the confirmation dialog.
        Return BeginUnload(invokeid, True, callback, state)
    End Function

    ''' <summary>
    ''' Begin unload of the window
    ''' </summary>
    ''' <param name="invokeid">used to transfer additional information to async result</param>
    ''' <param name="verbose">Flag if unload will be invoked only in the frame or everywhere</param>
    ''' <param name="callback">callback method that will be called if action complete</param>
    ''' <param name="state">additional information to manage the callback function</param>
    ''' <returns>Additional information for callback function, to manage action</returns>
    Public Function BeginUnload(ByVal invokeid As String, ByVal verbose As Boolean, ByVal callback As System.AsyncCallback, ByVal state As Object) As System.IAsyncResult Implements JALREFEN.Interfaces.IQuaneVelWindow1.BeginUnload
        Dim result As System.IAsyncResult = Nothing
        Dim start As Boolean = False
        SyncLock m_LockObject
            If (m_Result Is Nothing) Then
                m_Result = New PWUtil5.AsyncResult(Of Boolean)(callback, state)
                m_CancelUnload = False
                start = True
                result = m_Result
            Else
                result = New AsyncResult(Of Boolean)(callback, state)
            End If
        End SyncLock
        ' Only one unload runs at a time. m_Result holds the running one, and m_CancelUnload is
        ' reset so a cancel from an earlier unload does not carry over. A second call gets its own
        ' result, which ActionUnloadFailed completes with FunctionAlreadyRunning, and the running
        ' unload is left untouched. Only the verbose path is handed the GUI thread invoker.
        If (start) Then
            PWUtil5.AsyncResultFactory.StartAction(New PWUtil5.ActionParameterResult1(Of Boolean)(result, invokeid, verbose), New System.Threading.WaitCallback(AddressOf ActionUnload), IIf(verbose, PWPO.GUIThreadInvoker, Nothing))
        Else
            PWUtil5.AsyncResultFactory.StartAction(New PWUtil5.ActionParameterResult1(Of Boolean)(result, invokeid, verbose), New System.Threading.WaitCallback(AddressOf ActionUnloadFailed), PWPO.GUIThreadInvoker)
        End If
        Return result
    End Function


    ''' <summary>
    ''' Cancel the unload of the window, only while unload was not ended(called)
    ''' </summary>
    ''' <param name="result">Information of the async result to identify unload</param>
    ''' <returns>boolean value if cancel of unload was successfull</returns>
    Public Function CancelUnload(ByVal result As System.IAsyncResult) As Boolean Implements JALREFEN.Interfaces.IQuaneVelWindow1.CancelUnload
        Dim cancel As Boolean = False
        SyncLock m_LockObject
            ' Only the result object of the running unload matches. Results handed to rejected
            ' callers never do. The flag is read only by the waiting loop in ActionUnload, so it
            ' has no effect on the dialog path or after completion.
            If (m_Result Is result) Then
                m_CancelUnload = True
                cancel = True
            End If
        End SyncLock
        Return cancel
    End Function
    ''' <summary>
    ''' To get the result of the function "Unload"
    ''' </summary>
    ''' <param name="asyncResult">information of Unload function</param>
    ''' <returns>boolean value if cancel or unload of the window was successfull</returns>
    Public Function EndUnload(ByVal asyncResult As System.IAsyncResult) As Boolean Implements JALREFEN.Interfaces.IQuaneVelWindow1.EndUnload
        Return PWUtil5.AsyncResultFactory.EndActionBool(asyncResult)
    End Function

#End Region


#Region "copy from QuaneVelWindow"
    Private Delegate Sub RefreshDelegate()
    ''' <summary>
    ''' Order matters: PrintControl wins over the source type, then an internal project node is
    ''' asked for its control, and otherwise a progid from the use case is loaded. Returns Nothing
    ''' when no control can be obtained.
    ''' </summary>
    Public Shared Function LoadControObject(ByVal source As JALREFEN.Interfaces.IQuaneVelDescriptor, ByVal uityp As JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType, ByVal uitypinfo As String) As JALREFEN.Interfaces.IQuaneVelControl
        Dim pwctrl As JALREFEN.Interfaces.IQuaneVelControl = Nothing

        If (uityp = JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType.PW_FRM_PRINT) Then
            pwctrl = New QuaneVel.Print.ctrlPWPrint
        ElseIf TypeOf source Is JALREFEN.Intern.Interfaces.IQuaneVelProjectNodeInt Then
            Dim nodeint As JALREFEN.Intern.Interfaces.IQuaneVelProjectNodeInt = source
            Dim res As System.IAsyncResult = nodeint.BeginGetWindowControl(uityp, uitypinfo, Nothing, Nothing)
            If (res IsNot Nothing) Then
                Try
                    pwctrl = nodeint.EndGetWindowControl(res)
                Catch ex As Exception
                    ' An exception from EndGetWindowControl is logged, and Nothing is returned.
                    PWDebug.ShowData(1, "Exception calling GetWindowControl: " & ex.Message)
                End Try
            End If
        Else
            Dim progid As String = modUseCase.GetUserInterfaceProgId(source, uityp, uitypinfo, Nothing, False)
            If progid <> "" Then
                Dim AssemblyName As String = ""
                ' The progid may carry an assembly part before "|" and a class part before ".".
                ' Each part is split off with NextString only when its separator is present,
                ' otherwise that name stays empty.
                If InStr(progid, "|") > 0 Then
                    AssemblyName = PWUtil5.clsStringUtil.NextString(progid, "|")
                End If
                Dim ClassName As String = ""
                If (InStr(progid, ".") > 0) Then
                    ClassName = PWUtil5.clsStringUtil.NextString(progid, ".")
                End If
                pwctrl = CType(modAssemby.LoadObject(AssemblyName, progid, ClassName, "IQuaneVelControl", "Window", source), JALREFEN.Interfaces.IQuaneVelControl)
            End If
        End If
        Return pwctrl
    End Function


    Public Function LoadPWControl(Optional ByVal pwctrl As IQuaneVelControl = Nothing) As Boolean
        'Nun können wir uns um das eigentliche Control kümmern
        Dim success As Boolean = False

        ' If a control is already loaded, nothing happens and False is returned. A passed control
        ' is then neither used nor disposed.
        If (m_PWCtrl Is Nothing) Then
            If (pwctrl Is Nothing) Then
                pwctrl = LoadControObject(m_Source, m_UiTyp, m_UiTypInfo)
            End If
            If (pwctrl IsNot Nothing) Then
                Dim res As System.IAsyncResult = pwctrl.BeginInitialise(Me, m_Source, m_UiTyp, m_UiTypInfo, Nothing, Nothing)
                ' A Nothing result from BeginInitialise counts as failure.
                If (res IsNot Nothing) AndAlso (pwctrl.EndInitialise(res)) Then
                    m_PWCtrl = pwctrl
                    success = True
                End If
                ' Every control that failed initialisation is disposed here, including one passed
                ' in by the caller.
                If (Not success AndAlso ((TypeOf pwctrl Is System.IDisposable))) Then
                    CType(pwctrl, IDisposable).Dispose()
                End If
            End If

            If (success) Then
                Me.Controls.Add(m_PWCtrl)

                ' The inner control must derive from Windows Forms Control, or the cast throws.
                ' The container takes the control's size before Dock is set to Fill, so the
                ' control's own size becomes the container's client size.
                With CType(m_PWCtrl, System.Windows.Forms.Control)
                    Me.ClientSize = New System.Drawing.Size(.Width, .Height)
                    .Top = 0
                    .Left = 0
                    .Dock = System.Windows.Forms.DockStyle.Fill
                End With
            End If
        End If

        Return success
    End Function
#End Region

End Class
End Namespace
