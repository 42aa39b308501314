''' <summary>
''' Holds constants only, reached through the class name. Friend limits them to this assembly.
''' </summary>
Friend NotInheritable Class PWVersion
'*******************************************************************************
    'Namespace independent Declaration of Version Constants
    '*******************************************************************************
    Public Const CVERSION As String = "5.0.4.20"
    Public Const CPRODUCT As String = "QuaneVel 5.0"
    Public Const CCOMPANY As String = "QuaneVel Consortium e.V."
    Public Const CCOPYRIGHT As String = "Copyright © QuaneVel Consortium e.V."
End Class
