' Hosts a single control at index 0 of its own Controls collection, inside an MDI child window of
' the main form. Closing is passed to that control as a frmPWStdForm, and the window stays open if
' the control does not report itself closed. A client size stored by SetNormalSize is applied
' once, on the next resize that finds the window in the Normal state. While maximized, the window
' shows the main form's icon and keeps its own in m_Icon, and the shadowed Icon property reads and
' writes that stored icon until it is put back.
Imports PWUtil5

Namespace QuaneVel
Public Class frmMDIChild

#Region "Declarations"
	Private m_Language As PWUtil5.clsControlLanguageHelper

	''' <summary>
	''' Set only by SetNormalSize and cleared by the Resize handler, so a stored size is applied at
	''' most once.
	''' </summary>
	Private m_bNormalStateSizeExists As Boolean = False
	Private m_NormalStateSize As Size
	''' <summary>
	''' Holds the child's own icon while the main form's icon is shown in its place; Nothing when no
	''' swap is active.
	''' </summary>
	Private m_Icon As System.Drawing.Icon
	Private m_FormInit As Boolean = True
#End Region


    Public Sub New()

        MyBase.New()
        InitializeComponent()

        ' Takes family and point size from the system menu font; AutoScaleMode None stops the form
        ' from rescaling controls for that font.
        Me.Font = New Font(SystemInformation.MenuFont.FontFamily, SystemInformation.MenuFont.SizeInPoints, FontStyle.Regular, GraphicsUnit.Point)
        AutoScaleMode = Windows.Forms.AutoScaleMode.None
        m_Language = New PWUtil5.clsControlLanguageHelper(MainLanguage, Me, Nothing)

        SetLanguage()

    End Sub
    Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
        Try

            PWDebug.TraceIn()

            Try
                'attention: it is important to give the childs a chance to save their data with OnClosing event
                'therefore execute close instead of setting ischildclosing=true
                If Controls.Count > 0 Then
                    Dim frm As frmPWStdForm
                    frm = Controls.Item(0)
                    ' Calling Close rather than only flagging the child lets it handle its own
                    ' OnClosing, where it may refuse.
                    frm.Close()
                    If (Not frm.IsClosed) Then
                        ' Child still open, so the MDI window cancels too and skips the base
                        ' OnClosing.
                        e.Cancel = True
                        Exit Sub
                    End If

                End If
            Catch ex As Exception

            End Try

            MyBase.OnClosing(e)

            PWDebug.TraceOut()

        Catch ex As System.Exception

            PWDebug.ShowException(ex)

        End Try
    End Sub
    Protected Overrides Sub OnActivated(ByVal e As System.EventArgs)

        MyBase.OnActivated(e)
        ' Gives the main form a reference to this window on each activation.
        MainForm.TrackProjectNode(Me)

    End Sub
    Private Sub frmMDIChild_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        ' Moves focus from the frame to the hosted control, when there is one.
        If Not GetControl() Is Nothing Then
            GetControl.Focus()
        End If
    End Sub
    Private Sub frmMDIChild_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If (Me.WindowState = FormWindowState.Normal) Then
            If (m_bNormalStateSizeExists) Then
                ' Cleared before ClientSize is set, so the Resize raised by that assignment does
                ' not apply the size again.
                m_bNormalStateSizeExists = False
                Me.ClientSize = New Size(m_NormalStateSize.Width, m_NormalStateSize.Height)
            End If
        End If
    End Sub
    ''' <summary>
    ''' For example, SetNormalSize(640, 480) on a maximized window gives a 640 by 480 client area on
    ''' the first return to Normal and has no effect on later ones.
    ''' </summary>
    Public Sub SetNormalSize(ByVal iWidth As Integer, ByVal iHeight As Integer)
        m_bNormalStateSizeExists = True
        m_NormalStateSize.Width = iWidth
        m_NormalStateSize.Height = iHeight
    End Sub

    Private Sub frmMDIChild_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        If (Me.WindowState = FormWindowState.Maximized) Then
            ' The swap happens once per maximize; later SizeChanged events find m_Icon already set
            ' and leave it alone.
            If (IsNothing(m_Icon) And (Not IsNothing(MyBase.Icon))) Then
                m_Icon = MyBase.Icon
                MyBase.Icon = DirectCast(MainForm, Form).Icon
            End If
        Else
            If (Not IsNothing(m_Icon)) Then
                MyBase.Icon = m_Icon
                m_Icon = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' While the icon is swapped, the getter returns the child's own icon and the setter updates
    ''' m_Icon, so the new value appears when the window leaves the maximized state.
    ''' </summary>
    Public Shadows Property Icon() As System.Drawing.Icon
        Get
            If (Not IsNothing(m_Icon)) Then
                Return m_Icon
            End If
            Return MyBase.Icon
        End Get
        Set(ByVal Value As System.Drawing.Icon)
            If (Not IsNothing(m_Icon)) Then
                m_Icon = Value
            Else
                MyBase.Icon = Value
            End If
        End Set
    End Property
    Public Sub AddControl(ByVal ctrl As System.Windows.Forms.Control)
        Try

            PWDebug.TraceIn()

            Me.Controls.Add(ctrl)

            PWDebug.TraceOut()

        Catch ex As System.Exception

            PWDebug.ShowException(ex)

        End Try
    End Sub
    ''' <summary>
    ''' Returns Controls(0), or Nothing when the window is empty.
    ''' </summary>
    Public Function GetControl() As System.Windows.Forms.Control

        Dim ctrl As System.Windows.Forms.Control

        Try

            PWDebug.TraceIn()

            ctrl = Nothing
            If Me.Controls.Count > 0 Then
                ctrl = Me.Controls.Item(0)
            End If

            PWDebug.TraceOut()

        Catch ex As System.Exception

            PWDebug.ShowException(ex)

        End Try

        Return ctrl

    End Function

    Public Sub RemoveControl()
        Try

            PWDebug.TraceIn()

            If Me.Controls.Count > 0 Then
                ' Removes only the control at index 0, the same slot GetControl reads.
                Me.Controls.RemoveAt(0)
            End If

            PWDebug.TraceOut()

        Catch ex As System.Exception

            PWDebug.ShowException(ex)

        End Try
    End Sub


#Region "utilities"

    Private Sub SetLanguage()
        m_Language.Update()
    End Sub

#End Region
End Class
End Namespace
