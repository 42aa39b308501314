Partial Class frmBaseForm
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            PWDebug.RemoveDescriptorObject(Me)
        End If
        MyBase.Dispose(disposing)
    End Sub
End Class
