Imports JALREFEN.Interfaces
Imports JALREFEN.Enumerations

''' <summary>
''' Basis-Klasse für alle Aktionen
''' </summary>
Public MustInherit Class clsPWBaseAction
    Inherits clsPWBase
    ''' <summary>
    ''' Starts as INITIALIZED; StartAction proceeds only from this state, and only SetState changes
    ''' it.
    ''' </summary>
    Private m_State As enumPWActionState = enumPWActionState.INITIALIZED
    Private m_ErrorStr As String = ""
    ''' <summary>
    ''' Used only around the state write in SetState.
    ''' </summary>
    Private m_LockObject As New Object
    Private m_UIKernel As JALREFEN.Interfaces.IQuaneVelUIKernel = Nothing
    Public Event StateChanged As DelgateStateChangedEvent

    ''' <summary>
    ''' Initialisiert das Aktions-Objekt
    ''' </summary>
    Public Sub New(byval uikernel as JALREFEN.Interfaces.IQuaneVelUIKernel)
        m_UIKernel = uikernel
    End Sub

    Protected Overrides Function Dispose(ByVal disposing As Boolean) As Boolean
        ' With the kernel reference dropped, a later StartAction finds no invoker and returns
        ' False with an error text.
        m_UIKernel = nothing
        Return MyBase.Dispose(disposing)
    End Function

    ''' <summary>
    ''' Startet die Aktion asychron. 
    ''' </summary>
    Public Function StartAction() As Boolean
        ' Outside INITIALIZED the call returns False without setting an error text; only a missing
        ' invoker sets one.
        Dim bln As Boolean = False
        ' This method never changes the state itself; leaving INITIALIZED is up to the derived
        ' action through SetState.
        If (m_State = enumPWActionState.INITIALIZED) Then
            ' DoStartAction is handed to the kernel's GUI-thread invoker rather than called here,
            ' so True reports only that the hand-over happened.
            Dim invoker As IQuaneVelGUIThreadInvoker = TryCast(m_UIKernel,  IQuaneVelGUIThreadInvoker)
            If Not invoker Is Nothing Then
                bln = True
                invoker.BeginInvoke(new InvokeDelegate(AddressOf DoStartAction))
            Else
                SetErrorText("IQuaneVelGUIThreadInvoker not available!")
            End If
        End If
        Return bln
    End Function

    ''' <summary>
    ''' Methode zum Starten einer Aktion
    ''' </summary>
    Protected MustOverride Sub DoStartAction()

    ''' <summary>
    ''' bricht eine laufende Aktion ab.
    ''' </summary>
    ''' <remarks>Diese Methode kann von abgeleiteten Klassen überschrieben werden.</remarks>
    Public Overridable Function CancelAction() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' gibt den Status der Aktion zurück
    ''' </summary>
    Public ReadOnly Property State() As enumPWActionState
        Get
            Return m_State
        End Get
    End Property

    ''' <summary>
    ''' gibt die letzte Fehlerbeschreibung zurück
    ''' </summary>
    Public ReadOnly Property ErrorText() As String
        Get
            Return m_ErrorStr
        End Get
    End Property

    ''' <summary>
    ''' UIKernel
    ''' </summary>
    Protected ReadOnly Property UIKernel() As JALREFEN.Interfaces.IQuaneVelUIKernel
        Get
            Return m_UIKernel
        End Get
    End Property

    ''' <summary>
    ''' Setzt den Status der Aktion und löst das <see cref="StateChanged"/> Event aus
    ''' </summary>
    ''' <param name="state">neuer Zustand</param>
    Protected Sub SetState(ByVal state As enumPWActionState)
        SyncLock m_LockObject
            m_State = state
        End SyncLock
        ' The event is raised after the lock is released, so handlers run without holding it.
        OnStateChanged(state)
    End Sub

    ''' <summary>
    ''' setzt die Fehlerbeschreibung 
    ''' </summary>
    ''' <param name="errorstr">Fehlerbeschreibung</param>
    Protected Sub SetErrorText(ByVal errorstr As String)
        m_ErrorStr = errorstr
    End Sub

    ''' <summary>
    ''' oderschreiben für die Eventauslösung des Zustands
    ''' </summary>
    ''' <param name="state">neuer Zustand</param>
    Protected Overridable Sub OnStateChanged(ByVal state As enumPWActionState)
        RaiseEvent StateChanged(Me, state)
    End Sub

    Public Delegate Sub DelgateStateChangedEvent(ByVal sender As Object, ByVal newstate As enumPWActionState)

    Private Delegate Sub InvokeDelegate()
End Class
