' Registers each new instance with PWDebug.AddDescriptorObject when it is constructed.
Partial Public Class frmBaseForm

    Public Sub New()
        MyBase.New()
        PWDebug.AddDescriptorObject(Me)
    End Sub

End Class
