Namespace ButtonLibrary

    ''' <summary>
    ''' Push button of a <see cref="ButtonBar"/>.
    ''' </summary>
    Public Class CommandButton
        Inherits System.Windows.Forms.Button
    End Class

End Namespace
