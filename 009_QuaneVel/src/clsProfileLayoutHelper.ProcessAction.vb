Imports JALREFEN.Interfaces
Imports PWUtil5

Namespace QuaneVel
Partial Public Class clsProfileLayoutHelper

    ''' <summary>
    ''' Restores the windows and toolbars of the current profile: closes the windows the profile
    ''' doesn't hold, restores the docking windows, then the tabbed or classic MDI windows of the
    ''' current view, opens the profile's windows on their sources, then the toolbars. Bracketed
    ''' by LayoutIsLoading as the frame's other layout loads: its end drops the tabs that got no
    ''' window and selects the saved selected tab again.
    ''' </summary>
    Private Sub ProcessAction()
        Dim profile As clsProfile = ProfileCol.CurrentProfile
        Dim elements As Collection = If(profile.GetProfileWindowData(), New Collection)
        ' A window of a node that is no longer in the project is held by no profile.
        Dim held As Func(Of IQuaneVelWindow, Boolean) = Function(win) win.Source IsNot Nothing AndAlso
            (TypeOf win.Source IsNot IQuaneVelProjectNode OrElse win.Source Is SOLRIREL.Project.GetProjectNode(win.Source.Id)) AndAlso
            elements.Cast(Of clsProfileElement).Any(Function(e) e.SourceId = win.Source.Id AndAlso e.UITyp = win.UiTyp AndAlso e.TypInfo = win.UiTypInfo)
        OnProgress(Caption)
        MainForm.LayoutIsLoading = True
        ' Closed while they still have their pages; the layout below replaces the pages.
        For Each win As IQuaneVelWindow In PWPO.WindowCollection
            If Not m_Cancel AndAlso TypeOf win Is frmPWStdForm AndAlso CType(win, frmPWStdForm).ChildWindow AndAlso Not held(win) Then
                If Not AsyncActionHelper.UnloadWindow(win) Then LogOutput(win.Caption, False)
            End If
        Next
        If Not m_Cancel AndAlso Not profile.RestoreProfileDockingWindows() Then LogOutput(profile.Name, True)
        If Not m_Cancel Then
            If MainForm.TabbedMDI Then
                If Not profile.RestoreProfileTabbedWindows() Then LogOutput(profile.Name, True)
            Else
                If Not profile.PreRestoreProfileClassicMDIWindows() Then LogOutput(profile.Name, True)
            End If
        End If
        ' As LoadTabbedLayout does; windows open before have lost their pages with the old layout.
        ' The windows opened below take their pages as they open and are not attached again.
        For Each win As IQuaneVelWindow In PWPO.WindowCollection
            Dim frm As frmPWStdForm = TryCast(win, frmPWStdForm)
            If Not m_Cancel AndAlso MainForm.TabbedMDI AndAlso frm IsNot Nothing AndAlso frm.ChildWindow AndAlso Not frm.IsDocking AndAlso held(win) Then
                frm.AttachToTabPage()
            End If
        Next
        ' A project node's window opens through the UI kernel as the device menu opens it, any
        ' other window as the layout files open theirs.
        For Each element As clsProfileElement In elements
            If m_Cancel Then Exit For
            Dim node As IQuaneVelProjectNode = SOLRIREL.Project.GetProjectNode(element.SourceId)
            If Not element.IsDTMWindow Then
                If Not clsProfile.LoadProfileWindow(element) Then LogOutput(element.SourceId, True)
            ElseIf node Is Nothing OrElse PWPO.Action.DoProjectNodeAction(clsGuid.GetGuid(False), node, element.UITyp, element.TypInfo) = "" Then
                LogOutput(If(node Is Nothing, element.SourceId, node.Caption), True)
            End If
        Next
        If Not m_Cancel Then profile.RestoreProfileToolStrips()
        MainForm.LayoutIsLoading = False
    End Sub

End Class
End Namespace
