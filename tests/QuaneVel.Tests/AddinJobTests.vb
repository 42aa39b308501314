Imports JALREFEN.Enumerations
Imports JALREFEN.Interfaces
Imports PWUtil5
Imports QuaneVel

''' <summary>
''' What an add-in has the frame do through the UI kernel.
''' </summary>
<Collection("Frame")>
Public Class AddinJobTests

    Private Const CPROJECTADDIN As String = "{6A1C52E0-8D47-4E2B-9B35-0F7A4C61D2B8}"
    Private ReadOnly m_Frame As clsFrameFixture

    Public Sub New(frame As clsFrameFixture)
        m_Frame = frame
        m_Frame.Answer = QuaneVelEnumMessageReturn.ID_MSGRC_NO
        m_Frame.WaitFor(Function() m_Frame.Window(clsFrameFixture.CPROJECTWINDOW) IsNot Nothing)
    End Sub

    Private Sub SetShowProgressWindow(ByVal value As Boolean)
        modFrameJobs.Modal(Of frmOptions)(m_Frame, Sub() ClickOpened("&Extras", "&Optionen"),
                                        Sub(frm) m_Frame.OnGui(Sub()
                                                                   frm.chkShowProgressWindow.Checked = value
                                                                   frm.btOK.PerformClick()
                                                               End Sub))
    End Sub

    Private Function ProgressBars() As Integer
        Return m_Frame.OnGui(Function() Controls(Of ctrlProgress)(modGlobalVariables.MainForm).Count)
    End Function

    <Fact>
    Public Sub AProgressWindowClosedBeforeAnyProgressLeavesNoBarInTheMainWindow()
        SetShowProgressWindow(True)
        Try
            Dim ui As IQuaneVelUIKernel = modGlobalVariables.PWPOUiKernel
            Dim wndid As String = ui.EndShowNonModalProgressWindow(ui.BeginShowNonModalProgressWindow(clsGuid.GetGuid(False), ui.GetAddin(CPROJECTADDIN), "Scan", Nothing, Nothing))
            m_Frame.WaitFor(Function() ProgressBars() = 1)
            Dim win As IQuaneVelWindow = m_Frame.OnGui(Function() modGlobalVariables.PWPO.WindowCollection.First(Function(w) CType(w, IQuaneVelDescriptor).Id = wndid))

            Assert.True(win.EndUnload(win.BeginUnload(clsGuid.GetGuid(False), Nothing, Nothing)))

            m_Frame.WaitFor(Function() ProgressBars() = 0)
        Finally
            SetShowProgressWindow(False)
        End Try
    End Sub

End Class
