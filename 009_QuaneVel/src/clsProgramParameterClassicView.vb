' Sets up the ClassicView program parameter by handing its names and False to clsProgramParameter.
Namespace QuaneVel
Friend Class clsProgramParameterClassicView
    Inherits clsProgramParameter

    Public Sub New()
        MyBase.New("ClassicView", False, "ClassicView", _
            "classicView")
    End Sub

End Class
End Namespace
