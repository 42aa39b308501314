Imports JALREFEN.Classes
Imports JALREFEN.EventArgs
Imports JALREFEN.Interfaces
Imports PWUtil5

''' <summary>
''' The error log window that the frame opens from its status bar error indicator (the registry
''' section ErrorIndicator names this add-in and the type info ####ERRORLOG####): the entries of
''' the kernel's error handler, newest first; the button clears them.
''' </summary>
Public Class ctrlErrorLog
    Inherits ctrlPWBase

    ''' <summary>
    ''' Fixed class id returned by IQuaneVelDescriptor_Id; it differs from the ids of ctrlInfo and
    ''' ctrlProject.
    ''' </summary>
    Private Const CCLASSID_ERRORLOG_CONTROL As String = "{3F8C2A91-6B4D-4E7A-A5C0-D21E9B74F638}"

    Private WithEvents m_List As ListView
    ''' <summary>
    ''' WithEvents so that m_Clear_Click can attach through its Handles clause.
    ''' </summary>
    Private WithEvents m_Clear As Button
    Private m_Source As clsAddin
    ''' <summary>
    ''' Set in OnInitialized and set to Nothing in OnUnload; FillList and OnUnload treat Nothing as
    ''' not attached.
    ''' </summary>
    Private m_ErrorHandler As IQuaneVelErrorHandler
    ''' <summary>
    ''' Caption until OnInitialized looks up the translated text, and the default passed to that
    ''' lookup.
    ''' </summary>
    Private m_NameStr As String = "Fehler Monitor"

    Public Sub New()
        MyBase.New()
        m_List = New ListView
        m_List.Dock = DockStyle.Fill
        m_List.View = View.Details
        m_List.FullRowSelect = True
        ' The three columns match, in order, the three strings each row is built from in FillList.
        m_List.Columns.Add("Zeit", 140)
        m_List.Columns.Add("Quelle", 120)
        m_List.Columns.Add("Fehler", 600)
        m_Clear = New Button
        m_Clear.Dock = DockStyle.Bottom
        m_Clear.Text = "Löschen"
        Me.Controls.Add(m_List)
        ' Added after the list, the button is docked first, so the filled list takes only the
        ' space above it; in the other order the list would cover the button.
        Me.Controls.Add(m_Clear)
        SetStandardSize(New Size(640, 320))
    End Sub

    Protected Overrides ReadOnly Property IQuaneVelDescriptor_Id() As String
        Get
            Return CCLASSID_ERRORLOG_CONTROL
        End Get
    End Property

    Public Overrides ReadOnly Property IQuaneVelInfomation_Name() As String
        Get
            Return m_NameStr
        End Get
    End Property

    Protected Overrides Function OnInitialized() As Boolean
        ' When the base fails, nothing is subscribed, so OnUnload's removals find no handlers of
        ' this control.
        If Not MyBase.OnInitialized() Then Return False
        ' Throws when Source is not a clsAddin.
        m_Source = CType(Source, clsAddin)
        m_ErrorHandler = m_Source.PWPOUiKernel.QuaneVelKernel.ErrorHandler
        m_NameStr = m_Source.MainLanguage.GetString("PWPROJECT", "ErrorLog", m_NameStr)
        Wnd.BeginSetCaption(clsGuid.GetGuid(False), m_NameStr, Nothing, Nothing)
        ' Subscribing before the first FillList means an entry added in between still triggers a
        ' refill instead of being missed.
        AddHandler m_ErrorHandler.AddEvent, AddressOf ErrorHandler_Add
        AddHandler m_ErrorHandler.ClearEvent, AddressOf ErrorHandler_Clear
        FillList()
        Return True
    End Function

    Protected Overrides Function OnUnload() As Boolean
        If m_ErrorHandler IsNot Nothing Then
            ' Removing the handlers stops the error handler from calling FillList on this control
            ' after it is unloaded.
            RemoveHandler m_ErrorHandler.AddEvent, AddressOf ErrorHandler_Add
            RemoveHandler m_ErrorHandler.ClearEvent, AddressOf ErrorHandler_Clear
            ' Nothing makes a second OnUnload skip this block and makes a queued FillList return
            ' early.
            m_ErrorHandler = Nothing
        End If
        Return MyBase.OnUnload()
    End Function

    Private Sub FillList()
        If Me.InvokeRequired Then
            ' Events may arrive on another thread; the fill is queued to the GUI thread and this
            ' call returns at once.
            Me.BeginInvoke(New MethodInvoker(AddressOf FillList))
            Exit Sub
        End If
        ' Checked after the thread hop, because the control may have been unloaded before the
        ' queued call runs.
        If m_ErrorHandler Is Nothing Then Exit Sub
        m_List.BeginUpdate()
        m_List.Items.Clear()
        ' The list is rebuilt whole on every add or clear, in reverse collection order; a
        ' description "a" CR LF CR LF "b" splits into "a" and "b" and shows as "a b".
        For Each err As QuaneVelErrorDescriptor In m_ErrorHandler.Collection.Reverse
            Dim src As String = ""
            ' An entry without a source leaves the Quelle column empty.
            If err.Source IsNot Nothing Then src = err.Source.Id
            ' A cell of several lines is drawn empty under Mono: the row shows the lines one after another.
            m_List.Items.Add(New ListViewItem(New String() {err.TimeStamp.ToString, src, String.Join(" ", err.Description.Split(New Char() {ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries))}))
        Next
        m_List.EndUpdate()
    End Sub

    Private Sub ErrorHandler_Add(ByVal sender As Object, ByVal e As QuaneVelEventActionErrorDescriptorArgs)
        ' Both handlers ignore their arguments and rebuild the whole list.
        FillList()
    End Sub

    Private Sub ErrorHandler_Clear(ByVal sender As Object, ByVal e As QuaneVelEventActionBaseArgs)
        FillList()
    End Sub

    Private Sub m_Clear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_Clear.Click
        ' The list is not emptied here; the error handler's ClearEvent calls ErrorHandler_Clear,
        ' whose FillList empties it.
        m_ErrorHandler.BeginClear(clsGuid.GetGuid(False), Nothing, Nothing)
    End Sub

End Class
