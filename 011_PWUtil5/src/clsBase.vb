''' <summary>
''' Objects built with the trace flag on are registered with PWDebug here and removed again on the
''' first Dispose.
''' </summary>
Public MustInherit Class clsBase
    Inherits Object
    Implements IDisposable
    Private m_Disposed As Integer = 0
    Private m_TraceFlag As Boolean = True

    Public Sub New()
        PWDebug.AddDescriptorObject(Me)
    End Sub

    Public Sub New(ByVal traceflag As Boolean)
        m_TraceFlag = traceflag
        If m_TraceFlag Then PWDebug.AddDescriptorObject(Me)
    End Sub

    ''' <summary>
    ''' The Interlocked exchange lets only the first caller, from any thread, reach Dispose(True);
    ''' every later call does nothing.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' finalize only if we are calling Dispose() for the 1st time
        If Threading.Interlocked.Exchange(m_Disposed, 1) = 0 Then
            ' we MUST call Dispose(True) only once
            If Me.Dispose(True) Then
                GC.SuppressFinalize(Me)
            End If
        End If
    End Sub

    ''' <summary>
    ''' MUST be called only once.  See Finalize() & Dispose().
    ''' </summary>
    ''' <returns>return true if the object was properly disposed,
    ''' return false if the object was disposed already.</returns>
    Protected Overridable Function Dispose(ByVal disposing As Boolean) As Boolean
        Dispose = False
        If disposing Then
            ' Only traced objects were registered, so only they are removed.
            If m_TraceFlag Then PWDebug.RemoveDescriptorObject(Me)
        End If
        Dispose = True
    End Function

    Public ReadOnly Property IsDisposed() As Boolean
        Get
            Return (m_Disposed <> 0)
        End Get
    End Property
End Class
