' ShowStatusBar program parameter, built with True and four names, one more than the others pass.
Namespace QuaneVel
Friend Class clsProgramParameterShowStatusbar
    Inherits clsProgramParameter

    Public Sub New()
        MyBase.New("ShowStatusBar", True, "Statusbar", _
            "ShowStatusBar", "showStatusBar")
    End Sub

End Class
End Namespace
