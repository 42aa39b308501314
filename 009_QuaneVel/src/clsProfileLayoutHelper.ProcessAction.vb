Namespace QuaneVel
Partial Public Class clsProfileLayoutHelper

    ''' <summary>
    ''' Restores the windows and toolbars of the current profile: docking windows, then the tabbed
    ''' or classic MDI windows of the current view, then the toolbars.
    ''' </summary>
    Private Sub ProcessAction()
        Dim profile As clsProfile = ProfileCol.CurrentProfile
        OnProgress(Caption)
        If Not m_Cancel AndAlso Not profile.RestoreProfileDockingWindows() Then LogOutput(profile.Name, True)
        If Not m_Cancel Then
            If MainForm.TabbedMDI Then
                If Not profile.RestoreProfileTabbedWindows() Then LogOutput(profile.Name, True)
            Else
                If Not profile.PreRestoreProfileClassicMDIWindows() Then LogOutput(profile.Name, True)
            End If
        End If
        If Not m_Cancel Then profile.RestoreProfileToolStrips()
    End Sub

End Class
End Namespace
