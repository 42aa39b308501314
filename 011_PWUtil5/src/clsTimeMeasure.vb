''' <summary>
''' Messen von zeitdauern
''' </summary>
''' <example>
''' <para>Things you do a lot:</para>
''' <para><c>Dim tm as clsTimeMeasure = new clsTimeMeasure()</c></para>
''' <para><c>Dim str as String = tm.ToString()</c></para>
''' </example>
Public Class clsTimeMeasure
    Private m_CreationTime As DateTime

    ''' <summary>
    ''' Gibt die Strings als Format Hh:Mm:Ss:Mil
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim dt As Date = Now()
        Dim span As TimeSpan = dt.Subtract(m_CreationTime)
        Dim str As String
        ' Parts are printed unpadded and days are dropped; e.g. 1 h 2 min 3.045 s reads
        ' "1:2:3:45". Now is the wall clock, so clock changes shift the result.
        str = span.Hours.ToString() & ":" & span.Minutes.ToString() & ":" & span.Seconds.ToString() & ":" & span.Milliseconds.ToString()
        Return str
    End Function

    ''' <summary>
    ''' Initialisiert und Startet das Messen
    ''' </summary>
    Public Sub New()
        m_CreationTime = Now()
    End Sub

End Class
