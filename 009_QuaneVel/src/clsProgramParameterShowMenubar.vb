' ShowMenuBar program parameter whose registry read and save are overridden to do nothing.
Namespace QuaneVel
Friend Class clsProgramParameterShowMenubar
    Inherits clsProgramParameter

    Public Sub New()
        MyBase.New("ShowMenuBar", True, "ShowMenuBar", _
            "showMenuBar")
    End Sub

    Friend Overrides Sub ReadFromRegistry()

    End Sub

    Friend Overrides Sub SaveToRegistry()

    End Sub
End Class
End Namespace
