#Region " Imports"
Imports System.ComponentModel
Imports JALREFEN.EventArgs
Imports JALREFEN.Interfaces
Imports PWUtil5
#End Region

Namespace QuaneVel
''' <summary>
''' This is the modal wait dialog shown while a control unloads. The result is True only when
''' EndUnload reported success.
''' </summary>
Public Class frmUnloadControl

#Region " Private Membervariables "
    Private m_Ctrl As IQuaneVelControl
    Private m_Activated As Boolean
    Private m_Cancel As Boolean
    Private m_Language As clsControlLanguageHelper
#End Region

    Public Overloads Sub UnloadForm()
        Me.m_Cancel = False
        Me.Refresh()
        Me.Close()
    End Sub


#Region " Public method's "

    'Está función se utiliza sólo para cerrar la ventana de "Cerrando Interfaz de Usuario"
    Public Overloads Function ShowDialog(ByVal ctrl As JALREFEN.Interfaces.IQuaneVelControl, ByVal caption As String) As Boolean
        m_Ctrl = ctrl
        m_Activated = False
        ' Starting as cancelled means any close without a successful unload reports failure. That
        ' covers the close button, a missing control, and a Nothing result from BeginUnload.
        m_Cancel = True
        Me.txtDevice.Text = caption
        ShowDialog(MainForm)
        Return (Not (m_Cancel))

    End Function

#End Region

#Region " Constructor "
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Me.Font = New Font(System.Windows.Forms.SystemInformation.MenuFont, FontStyle.Regular)
        m_Language = New clsControlLanguageHelper(MainLanguage, Me, Nothing)
        m_Language.Update()
    End Sub
#End Region

#Region "QuaneVelControl Event's "
    Protected Overrides Sub OnActivated(ByVal e As System.EventArgs)
        ' The guard starts the unload only once, even when the dialog is activated again.
        If Not (m_Activated) Then
            m_Activated = True
            Dim ctrl_ As IQuaneVelControl
            ctrl_ = m_Ctrl
            If ctrl_ Is Nothing Then
                Me.Close()
            Else
                Dim result_ As IAsyncResult
                result_ = ctrl_.BeginUnload(AddressOf Control_Unload, Nothing)
                If result_ Is Nothing Then
                    Me.Close()
                End If
            End If
            ' OnActivated event
            MyBase.OnActivated(e)
        End If
    End Sub
    Protected Overrides Sub OnShown(ByVal e As System.EventArgs)
        MyBase.OnShown(e)
        ' Mono without a window manager raises no Activated for the dialog: the unload starts here too.
        OnActivated(e)
    End Sub
    Private Sub btOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btOK.Click
        Me.Close()
    End Sub
    Private Delegate Sub CloseDelegate()

    ''' <summary>
    ''' The unload callback may run on another thread, so Close is marshalled to the GUI thread.
    ''' After Dispose clears m_Ctrl, this callback does nothing.
    ''' </summary>
    Private Sub Control_Unload(ByVal result As System.IAsyncResult)
        Dim ctrl_ As IQuaneVelControl
        ctrl_ = m_Ctrl
        If ctrl_ IsNot Nothing Then
            If ctrl_.EndUnload(result) Then
                m_Cancel = False
            End If
            PWPOUiKernel.GUIThreadInvoker.Invoke(New CloseDelegate(AddressOf Me.CloseBox))
        End If
    End Sub

    ''' <summary>
    ''' Mono ignores the Close of a box that a modal box shown after it disables (the unload of
    ''' another window, run in this box's loop): its dialog result ends the box's loop all the same.
    ''' </summary>
    Private Sub CloseBox()
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
#End Region

End Class
End Namespace
