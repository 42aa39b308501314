Partial Class ctrlListView
    Inherits System.Windows.Forms.ListView

    Private components As System.ComponentModel.IContainer

    ''' -------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Überschreibt dispose um Resourcen aufzuräumen.
    ''' </summary>
    ''' <param name="disposing">prüfen ob Dispose() von Benutzer aufgerufen wurde oder nicht. (true bzw. false) </param>
    ''' <remarks>
    ''' </remarks>
    ''' --------------------------------------------------------------------------------------------------------
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If components IsNot Nothing Then components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub


    ''' -------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Hilfsmethode Windows Form-Designer-Unterstützung - Der Inhalt der Methode darf 
    ''' Nicht mit dem Code-Editor geändert werden.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' --------------------------------------------------------------------------------------------------------
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub

End Class
