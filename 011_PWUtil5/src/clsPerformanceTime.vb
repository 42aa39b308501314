''' <summary>
''' Implementiert eine Zeit/Time-Measurement Funktion.
''' </summary>
<System.Runtime.InteropServices.ComVisibleAttribute(False)> _
Public Class clsPerformanceTime
    Private declare Function QueryPerformanceCounterWin Lib "kernel32.dll" Alias "QueryPerformanceCounter" (ByRef lpPerformanceCount as Long) as Integer
    Private declare Function QueryPerformanceFrequencyWin Lib "kernel32.dll" Alias "QueryPerformanceFrequency" (ByRef lpFrequency as Long) as Integer
    ' Mono on Linux has no kernel32: there the Stopwatch counter (the same counter on Windows) stands in.
    Private Shared Function QueryPerformanceCounter(ByRef lpPerformanceCount As Long) As Integer
        If Environment.OSVersion.Platform <> PlatformID.Unix Then Return QueryPerformanceCounterWin(lpPerformanceCount)
        lpPerformanceCount = Stopwatch.GetTimestamp()
        Return 1
    End Function
    Private Shared Function QueryPerformanceFrequency(ByRef lpFrequency As Long) As Integer
        If Environment.OSVersion.Platform <> PlatformID.Unix Then Return QueryPerformanceFrequencyWin(lpFrequency)
        lpFrequency = Stopwatch.Frequency
        Return 1
    End Function
    Private _frequency as Double
    private _startTick as Long
    private _startTickInc as Long

    ''' <summary>
    ''' Initialisiert die Performance-Time und ermittelt die Auflösung
    ''' </summary>
    Public Sub New()
        Dim frequency as Long = 1
        QueryPerformanceFrequency(frequency)
        ' Stored as ticks per millisecond so every division below yields milliseconds; e.g. a
        ' 10,000,000 Hz counter gives 10,000, and a difference of 25,000 ticks reads as 2.5 ms.
        _frequency = frequency / 1000.0
    End Sub
	
    ''' <summary>
    ''' Gibt die Aktuelle Zeit in Ticks einer hochauflösenden Uhr zurück
    ''' </summary>
	Public Shared ReadOnly Property CurrentTimeTick() as Long
	    Get
	        ' Shared, so it returns raw ticks only; converting them to milliseconds needs an
	        ' instance's frequency through Ticks2MS.
	        Dim ticks as Long = 0
            QueryPerformanceCounter(ticks)
            Return ticks
        End Get
	End Property

    ''' <summary>
    ''' Gibt die Aktuelle Zeit einer hochauflösenden Uhr in Millisekunden zurück
    ''' </summary>
	Public ReadOnly Property CurrentTimeMS() as Double
	    Get
	        Dim ticks as Long = 0
            QueryPerformanceCounter(ticks)
            Return ticks / _frequency
        End Get
	End Property
    
    ''' <summary>
    ''' Gibt die Zeit in Millisekunden seit setzen des Startwertes zurück
    ''' </summary>
    ''' <remarks>vor Verwendung die Zeit Starten mit <see cref="SetStart"></see></remarks>
	Public ReadOnly Property TimeElapstMS() as Double
	    Get
	        Dim ticks as Long = 0
            QueryPerformanceCounter(ticks)
            ' Before SetStart has run, _startTick is 0 and this returns the whole counter value in
            ' milliseconds.
            Return (ticks - _startTick) / _frequency
        End Get
	End Property
    
    ''' <summary>
    ''' Gibt die Inkrimental-Zeit in Millisekunden seit dem letzen aufrufen dieser Methode oder <see cref="SetStart"></see>
    ''' </summary>
    ''' <remarks>Vor Verwendung die Zeit Starten mit <see cref="SetStart">Setstart</see></remarks>
    Public ReadOnly Property TimeElapstIncMS() As Double
        Get
            Dim ticks As Long = 0
            QueryPerformanceCounter(ticks)
            Dim diff As Long = ticks - _startTickInc
            ' Every read moves the incremental start, so reading the property consumes the
            ' interval; a second read right after the first gives nearly zero.
            _startTickInc = ticks 'neuen Startwert setzen
            Return diff / _frequency
        End Get
    End Property
    ''' <summary>
    ''' Startet das "zählen" der Periode
    ''' </summary>
    Public Sub SetStart()
        Dim actmicrosecond as Long = 0
        QueryPerformanceCounter(actmicrosecond)
        _startTick = actmicrosecond
        ' Both starts are reset together so TimeElapstMS and TimeElapstIncMS count from the same
        ' tick.
        _startTickInc = actmicrosecond
    End Sub

    ''' <summary>
    ''' konvertiert Millisekunden nach Ticks
    ''' </summary>
    Public Function MS2Ticks(byval ms as Double) as Long
        ' Convert.ToInt64 rounds to the nearest whole tick, halves to even; e.g. 1.5 ms at 10,000
        ' ticks per ms gives 15,000.
        Return Convert.ToInt64(ms * _frequency)
    End Function
    
    ''' <summary>
    ''' konvertiert Ticks nach Millisekunden
    ''' </summary>
    Public Function Ticks2MS(byval ticks as Long) as Double
        Return  ticks / _frequency
    End Function
End Class
