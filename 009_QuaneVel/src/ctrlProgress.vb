Imports JALREFEN.Interfaces

Namespace QuaneVel
''' <summary>
''' Zeigt den Ladefortschritt eines Dokumentes und ist dazu in der Lage den Ladevorgang zu unterbrechen
''' Anzeige kann man nach dem StartDoc anzeigen klicken wieder einblendet wird
''' </summary>
''' <remarks>
''' Single Thread UI
''' </remarks>
Partial Public Class ctrlProgress

#Region " Delegates "
    ''' <summary>
    ''' Löst Thread-Konflikt, der beim Start eines Progresses entsteht, wenn SetProgress vom Changed-Event aufgerufen wird
    ''' </summary>
    Private Delegate Sub SetProcessDelegate(ByVal progress As Single, ByVal state As String)

    ''' <summary>
    ''' Löst Thread-Konflikt, der beim Start eines Progresses entsteht, wenn SetCaption von AFter_StartDoc im doitUserInterfaces
    ''' Thread aufgerufen wird
    ''' </summary>
    Private Delegate Sub SetCaptionDelegate()

#End Region

    Public Sub New(ByVal newProgressId As String)
        MyBase.New()

        'Required by the Windows Form Designer
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        m_ProgressId = newProgressId
        ' Seeded from the designer text, so Caption returns what is shown until it is set.
        m_Caption = lblSource.Text
        ' Cached for BeginInvoke. Dispose sets them to Nothing, and the callers then skip the
        ' cross-thread call.
        Me.m_SetProcessDelegate = New SetProcessDelegate(AddressOf SetProgressInt)
        Me.m_SetCaptionDelegate = New SetCaptionDelegate(AddressOf SetCaption)

    End Sub

#Region " Members "
    ' West Problem Reminder!
    ' *****************************************
    ' IF USED DELEGATES THEN CHECK FOR INVOCATION!
    ' OTHERWISE INTERNAL ERROR 1000 BY QUANEVEL!!!
    ' *****************************************
    ' Im Deutschen:
    ' 1000er Problem bei ctrlProgress
    ' ===============================
    ' Wenn die Delegates Aufgerufen werden so nur mit Invocation testen (InvokeRequired)
    ' OOHNE TEST auf Invocation LIEFERT DIE DELEGATE AUFGRUFFEN EINEN INTERNAL ERROR 1000


    Private m_ProgressId As String
    ' Logical - not hWnd from Windows Api
    Private m_WndId As String
    Private m_Caption As String

    Private m_SetProcessDelegate As SetProcessDelegate
    Private m_SetCaptionDelegate As SetCaptionDelegate
#End Region

#Region " Methods "

    ''' <summary>
    ''' Setzt Fortschrittsbalken und den Status in der Controlleiste des Dokumentes: "Progress : {0}%" 
    ''' </summary>
    ''' <param name="progress">Status in Prozent (0 % bis 100 %)</param>
    Private Sub SetProgressInt(ByVal progress As Single, ByVal state As String)
        Try
            ' ProgressBar.Value throws outside 0..100, so the value is clamped first. The percent
            ' label shows the clamped value, so 123.4 gives 100 and "100.0%".
            If progress < 0 Then
                progress = 0
            ElseIf progress > 100 Then
                progress = 100
            End If
            ' CInt rounds halves to even, so 56.5 sets the bar to 56 while the label reads
            ' "56.5%".
            Me.progBar.Value = CInt(progress)
            ' The LED flips once per update, so its blink rate follows the caller's update rate.
            Me.ctrlLedIndicator.Toggle()
            Me.lblState.Text = state
            Me.lblPercent.Text = Format(progress, "0.0") & "%"
            Me.Refresh()
        Catch ex As Exception
            PWUtil5.PWDebug.ShowException(ex)
        End Try
    End Sub

    Private Sub SetCaption()
        Try
            Me.lblSource.Text = m_Caption
        Catch ex As Exception
            PWUtil5.PWDebug.ShowException(ex)
        End Try
    End Sub

#End Region

#Region " Friend-Methods "
    Friend WriteOnly Property WindowId() As String
        Set(ByVal Value As String)
            m_WndId = Value
        End Set
    End Property

    ''' <summary>
    ''' Setzt Fortschrittsbalken und den Status in der Controlleiste des Dokumentes: "Progress : {0}%" 
    ''' mit Thread-Absicherung
    ''' </summary>
    Friend Sub SetProgress(ByVal progress As Single, ByVal state As String)
        ' Off the UI thread the update is queued with BeginInvoke, and this returns before the bar
        ' changes.
        If (Not Me.InvokeRequired) Then
            ' aufrfen ohne Delegate
            SetProgressInt(progress, state)

        ElseIf Not (Me.m_SetProcessDelegate Is Nothing) Then
            ' aufrufen um Delegate
            Me.BeginInvoke(Me.m_SetProcessDelegate, New Object() {progress, state})
        End If
    End Sub

    Friend Property Caption() As String
        Get
            Return Me.m_Caption
        End Get
        Set(ByVal Value As String)
            ' Stored before marshalling, so the getter sees the new value at once. A queued
            ' SetCaption reads m_Caption when it runs, so it shows the latest value.
            Me.m_Caption = Value

            If (Not Me.InvokeRequired) Then
                ' aufrfen ohne Delegate
                SetCaption()

            ElseIf Not (Me.m_SetCaptionDelegate Is Nothing) Then
                ' aufrufen um Delegate
                Me.BeginInvoke(Me.m_SetCaptionDelegate)
            End If
        End Set
    End Property

#End Region

#Region " Properties "

    Friend ReadOnly Property ProgressId() As String
        Get
            Return m_ProgressId
        End Get
    End Property

#End Region

#Region " EventHandler "
    Private Sub panelCenter_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles panelCenter.Resize
        Try
            ' With panel width 444 the bar is 444 - 8 - 14 - 4 = 418 wide, the button sits at Left
            ' 428, and the state label is 444 - 64 - 4 = 376 wide.
            Me.progBar.Width = Me.panelCenter.Width - 2 * Me.progBar.Left - Me.btClose.Width - 4
            Me.btClose.Left = Me.panelCenter.Width - Me.btClose.Width - 2
            Me.lblState.Width = Me.panelCenter.Width - Me.lblState.Left - Me.progBar.Left
        Catch
        End Try
    End Sub

    Private Sub btClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btClose.Click
        Try
            PWUtil5.PWDebug.TraceIn()

            ' If no window is found for m_WndId, the progress is removed here. Otherwise only the
            ' window's unload is started.
            Dim wnd As IQuaneVelWindow = PWPO.GetWindow(m_WndId)
            If (wnd Is Nothing) Then
                MainForm.RemoveProgress(Me.m_ProgressId, Me)

            Else
                wnd.BeginUnload(PWUtil5.clsGuid.GetGuid(False), Nothing, Nothing)
            End If

            PWUtil5.PWDebug.TraceOut(Nothing)
        Catch ex As Exception
            PWUtil5.PWDebug.ShowException(ex)
        End Try
    End Sub

#End Region

End Class
End Namespace
