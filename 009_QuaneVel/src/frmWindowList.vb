' Modal dialog that lists the open child windows and returns the Id of the one the user picks.
' OnLoad fills lstWindows from PWPO.WindowCollection, and OK or a double-click takes the selected
' item's data into m_ID. ShowDialog clears m_ID first and returns it after the dialog closes, so
' an empty string means cancelled.
Option Strict Off
Option Explicit On
Imports PWUtil5
Imports JALREFEN.Interfaces


Namespace QuaneVel
Friend Class frmWindowList
	Inherits PWUtil5.frmBaseForm

    ''' <summary>
    ''' This is the dialog's result; it stays empty unless OK or a double-click sets it.
    ''' </summary>
    Private m_ID As String
    Private m_Language As clsControlLanguageHelper

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Font = New Font(System.Windows.Forms.SystemInformation.MenuFont, FontStyle.Regular)

        ' Created after InitializeComponent, so the controls exist when SetLanguage runs.
        m_Language = New clsControlLanguageHelper(MainLanguage, Me, Nothing)
        SetLanguage()
    End Sub

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' daten aus dem frmWindowList in die rückgabewerte übertragen
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Function ShowDialog() As String
        '
        ' Set return string to empty to indicate cancel operation
        '
        m_ID = ""
        ' Shown modally with MainForm as owner; this call returns only after Close.
        MyBase.ShowDialog(MainForm)

        ' and return group string
        ShowDialog = m_ID
    End Function

    Private Sub SetLanguage()
        m_Language.Update()
    End Sub

    Private Sub btCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btCancel.Click
        Me.Close()
    End Sub
    Private Sub btOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btOk.Click
        clsListBox.GetListItemData(lstWindows, m_ID)
        Me.Close()
    End Sub


    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        Try
            PWDebug.TraceIn()
            Dim i As Integer
            Dim window As IQuaneVelWindow
            Dim sid As String

            ' Only frmPWStdForm entries flagged ChildWindow are listed, each with its caption, its
            ' collection index and its IQuaneVelDescriptor Id.
            For i = 0 To PWPO.WindowCollection.Count - 1
                If TypeOf PWPO.WindowCollection(i) Is frmPWStdForm Then
                    Dim f As frmPWStdForm = PWPO.WindowCollection(i)
                    If f.ChildWindow Then
                        window = f
                        sid = CType(window, JALREFEN.Interfaces.IQuaneVelDescriptor).Id
                        clsListBox.AddListItem(lstWindows, window.Caption, i, sid)
                    End If
                End If
            Next

            If lstWindows.Items.Count > 0 Then
                ' Preselecting the first entry lets OK return a value without a click in the list.
                lstWindows.SelectedIndex = 0
            End If

            PWDebug.TraceOut(Nothing)
        Catch ex As Exception
            PWDebug.ShowException(ex)
        End Try
        ' Called after the Try block, so Load handlers still run when filling the list fails.
        MyBase.OnLoad(e)
    End Sub

    Private Sub lstWindows_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstWindows.DoubleClick
        Call btOk_Click(btOk, New System.EventArgs())
    End Sub
End Class
End Namespace
