Imports JALREFEN.Interfaces

''' <summary>
''' Referenz-Zählendes Trace-Objekt
''' </summary>
Friend Class clsTraceObject
    ''' <summary>
    ''' Starts at 1 so the creator counts as the first holder; the value after each decrement shows
    ''' callers when the count reaches 0.
    ''' </summary>
    Private m_ReferenceCount As Long = 1
    
    ''' <summary>
    ''' Initialisiert ein neues TraceObjekt
    ''' </summary>
    ''' <param name="desc">TraceObjekt</param>
    Public Sub New(ByVal desc As IQuaneVelDescriptor)
        Descriptor = desc
    End Sub

    ''' <summary>
    ''' erhöht den ReferenzZähler
    ''' </summary>
    Public Sub IncReferenceCount()
        System.Threading.Interlocked.Increment(m_ReferenceCount)
    End Sub

    ''' <summary>
    ''' verringert den ReferenzZähler
    ''' </summary>
    ''' <returns>der aktuelle Referenzzähler</returns>
    Public Function DecReferenceCount() As Long
        Return System.Threading.Interlocked.Decrement(m_ReferenceCount)
    End Function

    ''' <summary>
    ''' ReadOnly, so the descriptor can be set only in the constructor.
    ''' </summary>
    Public ReadOnly Descriptor As JALREFEN.Interfaces.IQuaneVelDescriptor = Nothing
End Class
