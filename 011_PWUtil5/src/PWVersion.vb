''' <summary>
''' Version and product constants, visible only inside this assembly.
''' </summary>
Friend NotInheritable Class PWVersion
    Public Const CVERSION As String = "5.0.4.20"
    Public Const CPRODUCT As String = "QuaneVel 5.0"
    Public Const CCOMPANY As String = "Example Tool Group"
    Public Const CCOPYRIGHT As String = "Copyright © Example Tool Group"
End Class
