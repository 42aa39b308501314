' Wires shared state to the host kernel by storing its GUI-thread invoker and starting the debug
' module; a flag makes Initialize one-shot until Terminate.
Imports JALREFEN.Interfaces

Public Module SharedVariables

    Private m_Initialized As Boolean = False

    Public Sub Initialize(ByVal kernel As IQuaneVelKernel)
        If m_Initialized Then Exit Sub
        m_Initialized = True

        ctrlPWBase.PWGuiThreadInvoker = kernel.UserInterface.GUIThreadInvoker

        PWDebug.Initialize(kernel)
    End Sub

    ''' <summary>
    ''' Releases in reverse order and then re-arms Initialize.
    ''' </summary>
    Public Sub Terminate()
        ctrlPWBase.PWGuiThreadInvoker = Nothing
        PWDebug.Terminate()
        m_Initialized = False
    End Sub

End Module
