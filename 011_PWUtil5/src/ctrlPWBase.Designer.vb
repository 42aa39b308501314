Partial Class ctrlPWBase

    Private components As System.ComponentModel.IContainer

    ''' -------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Destructor.
    ''' </summary>
    ''' <param name="disposing">prüfen ob Dispose() von Benutzer aufgerufen wurde oder nicht. (true bzw. false) </param>
    ''' <remarks>
    ''' </remarks>
    ''' --------------------------------------------------------------------------------------------------------
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

        If (disposing) Then
            If (Not (components) Is Nothing) Then
                components.Dispose()
            End If
            PWDebug.RemoveDescriptorObject(Me)

            If Not (m_PWBase Is Nothing) Then
                m_PWBase.Dispose()
            End If

        End If
        m_PWBase = Nothing
        m_PWBaseDesc = Nothing
        m_PWBaseInfo = Nothing

        m_Source = Nothing
        m_Wnd = Nothing

        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ctrlPWBase))
        Me.SuspendLayout()
        '
        'ctrlPWBase
        '
        MyBase.Name = "ctrlPWBase"
        Me.ResumeLayout(False)

    End Sub

End Class
