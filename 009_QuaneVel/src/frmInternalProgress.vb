' Runs a Begin/End style asynchronous operation behind a modal progress dialog and returns its
' result. FactoryShowDialog stores the delegates, arguments and default result on a new form, then
' blocks in ShowDialog. OnLoad starts the timer, and its first tick starts the operation with
' ActionFinishCallback as completion callback. That callback stores the end result and closes the
' form on the UI thread, and the factory then reads the stored result.
Imports System.Windows.Forms
Imports JALREFEN
Imports JALREFEN.EventArgs
Imports PWUtil5

Namespace QuaneVel
Partial Public Class frmInternalProgress(Of TResult1)
    Inherits Form

    Public Shared Function FactoryShowDialog(parent As IWin32Window, title As String, beginaction As Func(Of Object(), AsyncCallback, Object, IAsyncResult), endaction As Func(Of IAsyncResult, TResult1), defresult As TResult1, ParamArray args() As Object) As TResult1
        ' The default is returned when the end delegate throws or the begin delegate returns
        ' Nothing, because m_Result is then never overwritten.
        Dim Result As TResult1 = defresult

        Using frm = New frmInternalProgress(Of TResult1)(title)
            frm.m_BeginAction = beginaction
            frm.m_EndAction = endaction
            frm.m_Args = args
            frm.m_Result = defresult

            frm.ShowDialog(parent)
            Result = frm.m_Result
        End Using

        Return Result
    End Function

    Public Sub New(ByVal title As String)
        ' dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        If title <> "" Then Me.Text = title
        Me.Font = New Drawing.Font(SystemInformation.MenuFont, FontStyle.Regular)
        m_Language = New clsControlLanguageHelper(MainLanguage, Me, Nothing)
        m_Language.Update()
    End Sub

    Private m_Language As clsControlLanguageHelper


    '********************************************************************
    '* Form Code
    '********************************************************************

#Region "private fields"
    Private m_BeginAction As Func(Of Object(), AsyncCallback, Object, IAsyncResult) = Nothing
    Private m_EndAction As Func(Of IAsyncResult, TResult1) = Nothing
    Private m_BeginActionFlag As Boolean = True
    Private m_CancelCallback As EventHandler(Of QuaneVelEventCancelBaseArgs) = Nothing
    Private m_Args As Object() = Nothing
    Private m_Result As TResult1
#End Region


    ''' <summary>
    ''' This may run on a worker thread, so the close is queued onto the form's thread with
    ''' BeginInvoke rather than called directly.
    ''' </summary>
    Private Sub ActionFinishCallback(ByVal ar As IAsyncResult)
        Try
            ' is an exception thrown then we forget about it. allready done
            m_Result = m_EndAction.Invoke(ar)
        Catch ex As Exception
            ' ignore it
        End Try


        Me.BeginInvoke(Sub()
                           Me.Close()
                       End Sub)

    End Sub


    Private Sub btCancel_Click(sender As Object, e As System.EventArgs) Handles btCancel.Click
    End Sub

    Private Sub timIndicator_Tick(sender As Object, e As System.EventArgs) Handles timIndicator.Tick
        ' Only the first tick uses the designer interval; the indicator then toggles every 200 ms.
        timIndicator.Interval = 200
        If m_BeginActionFlag Then
            m_BeginActionFlag = False
            ' A Nothing result means no operation was started and no callback will come, so the
            ' dialog closes at once.
            If m_BeginAction.Invoke(m_Args, AddressOf ActionFinishCallback, Nothing) Is Nothing Then
                Me.Close()
            End If
        End If
        ctrlLedIndicator.Toggle()
    End Sub

    Protected Overrides Sub OnLoad(e As System.EventArgs)
        MyBase.OnLoad(e)
        ' The cancel button is shown only when a cancel callback is set.
        btCancel.Visible = (m_CancelCallback IsNot Nothing)
        timIndicator.Enabled = True
    End Sub

End Class
End Namespace
