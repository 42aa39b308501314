' Provides a base user control for the host's descriptor, information and control interfaces. Most
' descriptor and information properties forward to an internal clsPWBaseCls object. Each lifecycle
' call (initialise, language, show, unload) comes as a Begin/End pair. Begin packs the arguments
' and a new AsyncResult into a parameter object and hands it to AsyncResultFactory.StartAction,
' together with the matching Action method and the shared PWGuiThreadInvoker. The Action method
' runs an overridable hook and completes the AsyncResult with the hook's value or its exception;
' the End method returns that outcome to the caller.
Imports System.ComponentModel

''' <summary>
''' Generic part for a user control.
''' </summary>
''' <remarks></remarks>
Partial Public Class ctrlPWBase
    Inherits System.Windows.Forms.UserControl
    Implements JALREFEN.Interfaces.IQuaneVelDescriptor
    Implements JALREFEN.Interfaces.IQuaneVelInfomation
    Implements JALREFEN.Interfaces.IQuaneVelControl2


    ' -------------------------------------------------------------------------------------------------------
    ' Variables
    ' -------------------------------------------------------------------------------------------------------
    Private m_PWBase As clsPWBase
    ''' <summary>
    ''' This field and the next hold the same object as m_PWBase, typed by interface, so the
    ''' forwarding properties below call the interface members.
    ''' </summary>
    Private m_PWBaseDesc As JALREFEN.Interfaces.IQuaneVelDescriptor
    Private m_PWBaseInfo As JALREFEN.Interfaces.IQuaneVelInfomation

    ''' <summary>
    ''' Remains Nothing unless the protected constructor set it. ActionInitialize fills it, together
    ''' with m_UiTyp and m_UiTypInfo, only while it is still Nothing.
    ''' </summary>
    Private m_Source As JALREFEN.Interfaces.IQuaneVelDescriptor = Nothing
    Private m_UiTyp As JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType
    Private m_UiTypInfo As String = ""
    Private m_Wnd As JALREFEN.Interfaces.IQuaneVelWindow = Nothing
    Private m_LanguageId As Integer
    Private m_StandardSize As Size

    ''' <summary>
    ''' Shared by all instances and passed to StartAction on every Begin call. Each instance
    ''' therefore uses whatever invoker was assigned last.
    ''' </summary>
    Friend Shared PWGuiThreadInvoker As JALREFEN.Interfaces.IQuaneVelGUIThreadInvoker = Nothing


#Region "Constructor / Destructor"
    ''' -------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Constructor.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' --------------------------------------------------------------------------------------------------------
    Public Sub New()
        MyBase.New()

        ' This-Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        ' Supplies Id, Version, Company, CompanyIcon, Icon and Name through the forwarding
        ' properties.
        m_PWBase = New clsPWBaseCls
        m_PWBaseDesc = m_PWBase
        m_PWBaseInfo = m_PWBase

        ' Instanzenzähler für Debugging erhöhen
        PWDebug.AddDescriptorObject(Me)
    End Sub

    ''' -------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Constructor als used for creating the descriptor when the constructor of this is called directly
    ''' in derived classes (e.g. to add it as a IsHandled object).
    ''' </summary>
    ''' <param name="desc"></param>
    ''' <remarks>
    ''' </remarks>
    ''' --------------------------------------------------------------------------------------------------------
    Protected Sub New(ByVal desc As JALREFEN.Interfaces.IQuaneVelDescriptor, ByVal typ As JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType, ByVal typinfo As String)
        ' Runs designer initialisation, creates the base object and registers with PWDebug before
        ' the fields are stored. Values given here take precedence over the ones later passed to
        ' BeginInitialise.
        Me.New()
        m_Source = desc
        m_UiTyp = typ
        m_UiTypInfo = typinfo
    End Sub

#End Region

#Region "Events"

#End Region

#Region "Protected Methods"
    ''' <summary>
    ''' Called by ActionInitialize after m_Wnd and the source fields are set. Its return value
    ''' becomes the result of EndInitialise.
    ''' </summary>
    Protected Overridable Function OnInitialized() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Called by ActionShow. An exception thrown here goes into the AsyncResult and is not raised
    ''' on the calling thread.
    ''' </summary>
    Protected Overridable Sub OnShow()

    End Sub

    ''' <summary>
    ''' Its return value becomes the result of EndUnload; the default True allows unloading.
    ''' </summary>
    Protected Overridable Function OnUnload() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Called after m_LanguageId is updated, so Language already returns the new id inside an
    ''' override.
    ''' </summary>
    Protected Overridable Sub OnLanguage()

    End Sub
#End Region

#Region "Protected Events"
    ''' <summary>
    ''' Raised only by SetStandardSize.
    ''' </summary>
    Public Event StandardSizeChanged As EventHandler(Of JALREFEN.EventArgs.QuaneVelEventBaseArgs) _
        Implements JALREFEN.Interfaces.IQuaneVelControl2.StandardSizeChanged

    Public Event RequestUnloadEvent As EventHandler(Of JALREFEN.EventArgs.QuaneVelEventCancelBaseArgs) Implements JALREFEN.Interfaces.IQuaneVelControl2.RequestUnloadEvent

    ''' <summary>
    ''' Lets derived controls raise RequestUnloadEvent, since a VB event can be raised only in its
    ''' declaring class.
    ''' </summary>
    Protected Sub OnRequestUnloadEvent(e As JALREFEN.EventArgs.QuaneVelEventCancelBaseArgs)
        RaiseEvent RequestUnloadEvent(Me, e)
    End Sub

#End Region

#Region "Protected Properties"
    ''' <summary>
    ''' Size.Empty is a valid argument and makes StandardSize fall back to the control's current
    ''' Size.
    ''' </summary>
    Protected Sub SetStandardSize(ByVal size As Size)
        m_StandardSize = size
        RaiseEvent StandardSizeChanged(Me, New JALREFEN.EventArgs.QuaneVelEventBaseArgs())
    End Sub

    Protected ReadOnly Property Source() As JALREFEN.Interfaces.IQuaneVelDescriptor
        Get
            Return m_Source
        End Get
    End Property

    ''' <summary>
    ''' Nothing until ActionInitialize has run.
    ''' </summary>
    Protected ReadOnly Property Wnd() As JALREFEN.Interfaces.IQuaneVelWindow
        Get
            Return m_Wnd
        End Get
    End Property

#End Region

#Region "Public Methods"

#End Region

#Region "Public Events"

#End Region

#Region "Public Properties"

    ''' <summary>
    ''' Id and Version are reached through the IQuaneVelDescriptor interface; derived controls
    ''' override IQuaneVelDescriptor_Id to give their own class id.
    ''' </summary>
    Protected Overridable ReadOnly Property IQuaneVelDescriptor_Id() As String Implements JALREFEN.Interfaces.IQuaneVelDescriptor.Id
        Get
            ' Derived controls override this to report their own class id in place of the base
            ' object's id.
            Return m_PWBaseDesc.Id
        End Get
    End Property

    ''' <summary>
    ''' Private and fixed, so every derived control reports ID_PWWINDOW.
    ''' </summary>
    Private ReadOnly Property ObjectTyp() As JALREFEN.Enumerations.QuaneVelEnumObjectTyp Implements JALREFEN.Interfaces.IQuaneVelDescriptor.ObjectTyp
        Get
            Return JALREFEN.Enumerations.QuaneVelEnumObjectTyp.ID_PWWINDOW
        End Get
    End Property

    Private ReadOnly Property Version() As String Implements JALREFEN.Interfaces.IQuaneVelDescriptor.Version
        Get
            Return m_PWBaseDesc.Version
        End Get
    End Property

    Public Overridable ReadOnly Property Company() As String Implements JALREFEN.Interfaces.IQuaneVelInfomation.Company
        Get
            Return m_PWBaseInfo.Company
        End Get
    End Property

    Public Overridable ReadOnly Property CompanyIcon() As Icon _
       Implements JALREFEN.Interfaces.IQuaneVelInfomation.CompanyIcon
        Get
            Return m_PWBaseInfo.CompanyIcon
        End Get
    End Property

    Public Overridable ReadOnly Property Description() As String _
       Implements JALREFEN.Interfaces.IQuaneVelInfomation.Description
        Get
            ' Unlike the other information properties, this returns fixed text instead of
            ' forwarding to m_PWBaseInfo.
            Return "QuaneVel 3.0 Window"
        End Get
    End Property

    Public Overridable ReadOnly Property Icon() As Icon _
    Implements JALREFEN.Interfaces.IQuaneVelInfomation.Icon
        Get
            Return m_PWBaseInfo.Icon
        End Get
    End Property

    Public Overridable ReadOnly Property IQuaneVelInfomation_Name() As String _
       Implements JALREFEN.Interfaces.IQuaneVelInfomation.Name
        Get
            Return m_PWBaseInfo.Name
        End Get
    End Property


#Region "IQuaneVelControl2 Implementation"

#Region "IQuaneVelControl2.Initialize()"
    ''' <summary>
    ''' state must be the ActionParameterResult4 built by BeginInitialise. A failure outside the
    ''' inner Try, such as a bad cast, reaches the outer Catch and goes to ShowException without
    ''' completing the AsyncResult.
    ''' </summary>
    Private Sub ActionInitialize(ByVal state As Object)
        Try
            PWDebug.TraceIn()
            Dim argoutput As ActionParameterResult4(Of JALREFEN.Interfaces.IQuaneVelWindow, JALREFEN.Interfaces.IQuaneVelDescriptor, JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType, String) = CType(state, ActionParameterResult4(Of JALREFEN.Interfaces.IQuaneVelWindow, JALREFEN.Interfaces.IQuaneVelDescriptor, JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType, String))
            Dim result As AsyncResult(Of Boolean) = CType(argoutput.AsyncResult, AsyncResult(Of Boolean))
            Dim value As Boolean = False

            Dim ex As Exception = Nothing
            Try
                ' The window is replaced on every initialise, even when the source came from the
                ' protected constructor.
                m_Wnd = argoutput.Result1
                If m_Source Is Nothing Then
                    m_Source = argoutput.Result2
                    m_UiTyp = argoutput.Result3
                    m_UiTypInfo = argoutput.Result4
                End If
                ' If an earlier step throws, value stays False and the exception is stored
                ' instead.
                value = OnInitialized()
            Catch e As Exception
                ex = e
            End Try

            'send AsyncResult
            If Not (ex Is Nothing) Then
                ' The caught exception completes the result, so the failure goes to the waiting
                ' caller and not to the invoker.
                result.SetAsCompleted(ex, False)
            Else
                result.SetAsCompleted(value, False)
            End If
            PWDebug.TraceOut(Nothing)
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Wraps the four arguments with a new AsyncResult(Of Boolean) that carries the caller's
    ''' callback and state. The IAsyncResult returned here is the one that EndInitialise expects.
    ''' </summary>
    Public Function BeginInitialise(wnd As JALREFEN.Interfaces.IQuaneVelWindow, srcobj As JALREFEN.Interfaces.IQuaneVelDescriptor, typ As JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType, typinfo As String,
                                    callback As System.AsyncCallback, state As Object) As System.IAsyncResult Implements JALREFEN.Interfaces.IQuaneVelControl2.BeginInitialise

        Dim argin As ActionParameterResult4(Of JALREFEN.Interfaces.IQuaneVelWindow, JALREFEN.Interfaces.IQuaneVelDescriptor, JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType, String) = New ActionParameterResult4(Of JALREFEN.Interfaces.IQuaneVelWindow, JALREFEN.Interfaces.IQuaneVelDescriptor, JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType, String)(New AsyncResult(Of Boolean)(callback, state), "", wnd, srcobj, typ, typinfo)
        'start async operation
        Return AsyncResultFactory.StartAction(argin, AddressOf Me.ActionInitialize, PWGuiThreadInvoker)
    End Function

    Public Function EndInitialise(asyncResult As IAsyncResult) As Boolean Implements JALREFEN.Interfaces.IQuaneVelControl2.EndInitialise
        ' Returns the value from OnInitialized, or the stored outcome when initialisation failed.
        Return AsyncResultFactory.EndActionBool(asyncResult)
    End Function
#End Region

#Region "IQuaneVelControl2.SetLanguage()"
    Private Sub ActionSetLanguage(ByVal state As Object)
        Try
            PWDebug.TraceIn()
            Dim argoutput As ActionParameterResult1(Of Integer) = CType(state, ActionParameterResult1(Of Integer))
            Dim result As AsyncResult(Of Boolean) = CType(argoutput.AsyncResult, AsyncResult(Of Boolean))
            Dim value As Boolean = False

            Dim ex As Exception = Nothing
            Try
                ' Stored before OnLanguage runs so the hook can read the new id through Language.
                m_LanguageId = argoutput.Result1
                OnLanguage()
                ' Success is always reported as True, because OnLanguage has no return value.
                value = True
            Catch e As Exception
                ex = e
            End Try

            'send AsyncResult
            If Not (ex Is Nothing) Then
                result.SetAsCompleted(ex, False)
            Else
                result.SetAsCompleted(value, False)
            End If
            PWDebug.TraceOut(Nothing)
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

    Public Function BeginSetLanguage(languageid As Integer,
                                     callback As System.AsyncCallback, state As Object) As System.IAsyncResult Implements JALREFEN.Interfaces.IQuaneVelControl2.BeginSetLanguage
        Dim argin As New ActionParameterResult1(Of Integer)(New AsyncResult(Of Boolean)(callback, state), "", languageid)
        'start async operation
        Return AsyncResultFactory.StartAction(argin, AddressOf Me.ActionSetLanguage, PWGuiThreadInvoker)
    End Function

    Public Function EndSetLanguage(asyncResult As IAsyncResult) As Boolean Implements JALREFEN.Interfaces.IQuaneVelControl2.EndSetLanguage
        Return AsyncResultFactory.EndActionBool(asyncResult)
    End Function
#End Region


#Region "IQuaneVelControl2.Show()"
    Private Sub ActionShow(ByVal state As Object)
        Try
            PWDebug.TraceIn()
            Dim argoutput As ActionParameter = CType(state, ActionParameter)
            ' Show has no result value, so this uses AsyncResultNoResult and completes it with
            ' Nothing on success.
            Dim result As AsyncResultNoResult = CType(argoutput.AsyncResult, AsyncResultNoResult)
            Dim ex As Exception = Nothing
            Try
                OnShow()
            Catch e As Exception
                ex = e
            End Try

            'send AsyncResult
            If Not (ex Is Nothing) Then
                result.SetAsCompleted(ex, False)
            Else
                result.SetAsCompleted(Nothing, False)
            End If
            PWDebug.TraceOut(Nothing)
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' The string argument is empty, as in every other Begin method here.
    ''' </summary>
    Public Function BeginShow(callback As System.AsyncCallback, state As Object) As System.IAsyncResult Implements JALREFEN.Interfaces.IQuaneVelControl2.BeginShow

        Dim argin As ActionParameter = New ActionParameter(New AsyncResultNoResult(callback, state), "")
        'start async operation
        Return AsyncResultFactory.StartAction(argin, AddressOf Me.ActionShow, PWGuiThreadInvoker)

    End Function

    ''' <summary>
    ''' Returns nothing; the outcome of ActionShow is taken only through
    ''' AsyncResultFactory.EndAction.
    ''' </summary>
    Public Sub EndShow(asyncResult As IAsyncResult) Implements JALREFEN.Interfaces.IQuaneVelControl2.EndShow
        AsyncResultFactory.EndAction(asyncResult)
    End Sub
#End Region

#Region "IQuaneVelControl2.Unload()"
    ''' <summary>
    ''' Overridable, unlike the other Action methods. An override must still complete the
    ''' AsyncResult(Of Boolean) from BeginUnload, because EndUnload reads a Boolean from it.
    ''' </summary>
    Protected Overridable Sub ActionUnload(ByVal state As Object)
        Try
            PWDebug.TraceIn()
            Dim argoutput As ActionParameter = CType(state, ActionParameter)
            Dim result As AsyncResult(Of Boolean) = CType(argoutput.AsyncResult, AsyncResult(Of Boolean))
            Dim value As Boolean = False

            Dim ex As Exception = Nothing
            Try
                ' False stays the result only when OnUnload returns False or throws.
                value = OnUnload()
            Catch e As Exception
                ex = e
            End Try

            'send AsyncResult
            If Not (ex Is Nothing) Then
                result.SetAsCompleted(ex, False)
            Else
                result.SetAsCompleted(value, False)
            End If
            PWDebug.TraceOut(Nothing)
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
    End Sub

    Public Function BeginUnload(callback As System.AsyncCallback, state As Object) As System.IAsyncResult Implements JALREFEN.Interfaces.IQuaneVelControl2.BeginUnload
        ' Builds an AsyncResult(Of Boolean) even though the parameter object is the plain
        ' ActionParameter used by Show.
        Dim argin As ActionParameter = New ActionParameter(New AsyncResult(Of Boolean)(callback, state), "")
        'start async operation
        Return AsyncResultFactory.StartAction(argin, AddressOf Me.ActionUnload, PWGuiThreadInvoker)
    End Function

    Public Function EndUnload(asyncResult As IAsyncResult) As Boolean Implements JALREFEN.Interfaces.IQuaneVelControl2.EndUnload
        Return AsyncResultFactory.EndActionBool(asyncResult)
    End Function
#End Region


    ''' <summary>
    ''' Defaults to False; derived controls override it to return True.
    ''' </summary>
    Public Overridable ReadOnly Property RestoreModalWindowPosition() As Boolean Implements JALREFEN.Interfaces.IQuaneVelControl2.RestoreModalWindowPosition
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Holds the enum's default value until the protected constructor or ActionInitialize sets it.
    ''' </summary>
    Public ReadOnly Property UiTyp() As JALREFEN.Enumerations.QuaneVelEnumUserinterfaceType Implements JALREFEN.Interfaces.IQuaneVelControl2.UiTyp
        Get
            Return m_UiTyp
        End Get
    End Property

    Public ReadOnly Property UiTypInfo() As String Implements JALREFEN.Interfaces.IQuaneVelControl2.UiTypInfo
        Get
            Return m_UiTypInfo
        End Get
    End Property

    ''' <summary>
    ''' Stays 0 until SetLanguage completes.
    ''' </summary>
    Public ReadOnly Property Language() As Integer Implements JALREFEN.Interfaces.IQuaneVelControl2.Language
        Get
            Return m_LanguageId
        End Get
    End Property

    Public ReadOnly Property StandardSize As System.Drawing.Size Implements JALREFEN.Interfaces.IQuaneVelControl2.StandardSize
        Get
            ' If SetStandardSize was never called, the current size is returned, for example
            ' 300x200. After SetStandardSize(400x300), 400x300 is returned. An explicit 0x0 counts
            ' as empty and also falls back.
            If m_StandardSize.IsEmpty Then Return Me.Size
            Return m_StandardSize
        End Get
    End Property


#End Region
#End Region

End Class
